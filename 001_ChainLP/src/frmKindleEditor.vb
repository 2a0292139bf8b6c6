''' <summary>
''' Pairs with the designer file, which declares Inherits Form and the controls.
''' </summary>
Class frmKindleEditor

End Class
