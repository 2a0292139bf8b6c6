' Fills the sort expression once, while it is empty, by turning DefaultSortMode into a bracketed
' column name plus an optional descending suffix.
Partial Public Class frmMain
    Inherits Form

    Public Sub InitSortMode()
        If m_SortMode = "" Then
            Select Case DefaultSortMode
                Case eSortMode.PATH_FILE
                    ' PATH_FILE keeps the expression empty and clears the descending flag, so no
                    ' suffix is added.
                    m_SortMode = ""
                    DefaultSortDescending = False
                Case eSortMode.FILE
                    m_SortMode = "[File]"
                Case eSortMode.MEMO
                    m_SortMode = "[TOC]"
                Case eSortMode.PATH
                    m_SortMode = "[Path]"
                Case eSortMode.SIZE
                    m_SortMode = "[Size]"
                Case eSortMode.FIGPATH
                    m_SortMode = "[FigPath]"
            End Select
            ' For example, SIZE with descending set gives "[Size] DESC".
            If DefaultSortDescending = True Then
                m_SortMode &= " DESC"
            End If
        End If
    End Sub

End Class
