''' <summary>
''' Controls and layout live in the designer partial; this part adds nothing.
''' </summary>
Class frmLRFEdit

End Class
