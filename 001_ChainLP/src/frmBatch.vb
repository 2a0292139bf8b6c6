''' <summary>
''' The log box and priority menu are laid out in the designer part.
''' </summary>
Friend Class frmBatch

End Class
