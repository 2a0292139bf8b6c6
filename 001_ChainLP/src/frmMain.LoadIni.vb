' Opens the file as UTF-8 and passes the reader to the LoadINI overload; read errors go to the
' console in batch mode or to a dialog whose Retry reopens the file.
Option Strict Off
Option Explicit On

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	Public Function LoadINI(ByVal Filename As String) As Boolean
		Dim sr As System.IO.StreamReader

		LoadINI = False
		'初期設定
		Do
			Try
				Dim enc As System.Text.Encoding = System.Text.Encoding.UTF8
				sr = New System.IO.StreamReader(Filename, enc)
			Catch ex As Exception
				Return False
			End Try
			Try
				LoadINI = LoadINI(sr)
			Catch ex As Exception
				sr.Close()
				sr.Dispose()
				Dim msg As String
				If g.EN Then
					msg = "Read Error:" & System.IO.Path.GetFileName(Filename)
				Else
					msg = "iniファイルの読み込みでエラーが発生しました。:" & System.IO.Path.GetFileName(Filename) & ControlChars.Lf & "続行しますか？"
				End If
				If g.bBatch Then
					Console.WriteLine(msg)
				Else
					Select Case MsgBox(msg, MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore)
						Case MsgBoxResult.Cancel
							End
						Case MsgBoxResult.Retry
							' The reader was closed above, so Retry reopens the file from the
							' start.
							Continue Do
						' Abort falls through to show the full exception before returning False.
						Case MsgBoxResult.Abort
						Case Else
							Return False
					End Select
					MsgBox(ex.ToString)
				End If
				Return False
			End Try
			Exit Do
		Loop
		sr.Close()
		sr.Dispose()
	End Function

End Class
