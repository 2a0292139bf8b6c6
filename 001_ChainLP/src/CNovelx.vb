''' <summary>
''' Loads a page image, optionally shrinks it, and turns it into a per-pixel ink map (BW, indexed x
''' + y * Width) plus ink counts per column (HLiner) and per row (VLiner). PreAnalyze cuts the page
''' into groups with MakeGroup, splits each Text group into vertical strips and character boxes with
''' MakePreTategaki, then fits a line through the character centres of each strip in GetCenterAngle
''' to estimate the page's skew in degrees. A Load overload must run first, because every scan reads
''' BW, Width and Height as it left them. PreGroupList holds the last PreAnalyze result, and the
''' GetPre* helpers read it to return page-number, text and overall bounding rectangles. The
''' remaining methods measure ink inside rectangles: run finding, line profiles, row and column
''' splitting, and shrinking or growing a box to fit the ink.
''' </summary>
Public Class CNovelx
	''' <summary>
	''' The bitmap Load clears this first and sets it again only at its end; a failed file open
	''' leaves it unchanged. PreAnalyze() refuses to run while it is False.
	''' </summary>
	Public IsLoad As Boolean = False
	Public FileName As String

	Public Enum eNombreMode
		中央下 = 0
		左右下 = 1
		左右上 = 2
	End Enum

	''' <summary>
	''' PreAnalyze() replaces this with the groups from MakeGroup. The GetPre* methods read it, so
	''' they reflect only the most recent analysis.
	''' </summary>
	Public PreGroupList As New ArrayList

	Private mSrcImage As Bitmap
	Private mWorkImage As Bitmap
	''' <summary>
	''' These are the working image size after any resize, not the source size. Every BW index (x +
	''' y * Width) and every clip in the scans depends on them.
	''' </summary>
	Private Width As Integer
	Private Height As Integer
	''' <summary>
	''' One flag per pixel of the working image, row by row. Every scan here counts a True cell as
	''' ink.
	''' </summary>
	Private BW() As Boolean
	Private BitImage() As Byte
	Private mStride As Integer
	Private mBitWide As Integer
	''' <summary>
	''' Despite the names, HLiner holds one ink count per column (length Width) and VLiner one per
	''' row (length Height). GetLiner fills both.
	''' </summary>
	Private HLiner() As UInt32
	Private VLiner() As UInt32
	''' <summary>
	''' Written by GetCenterAngle as the mean strip angle in degrees; bAngle tells whether any strip
	''' had enough characters to give one.
	''' </summary>
	Public Angle As Double
	Public bAngle As Boolean = False
	Public b2dan As Boolean = False
	''' <summary>
	''' Images at least this tall are scaled down to this height when Load is asked to resize;
	''' shorter images are never enlarged.
	''' </summary>
	Public DefaultHeight As Integer = 1500
	Public BWLevel As Integer = 200
	Public BWChannel As Integer = 0
	''' <summary>
	''' Smallest span, measured as max minus min coordinate, that MakeGroup keeps as a group.
	''' Smaller specks are dropped.
	''' </summary>
	Public intDust As Integer = 2
	Public PreMeltWidth As Integer = 50
	Public NombreMode As eNombreMode
	''' <summary>
	''' A row band is a page-number candidate only if it is no taller than this many pixels.
	''' </summary>
	Public NombreLimitH As Integer = 30
	''' <summary>
	''' GetTateAngle needs more than this many character centres in a strip before it fits a line.
	''' </summary>
	Public AngleCalcChars As Integer = 5
	''' <summary>
	''' Strips wider than 80 pixels get no angle in GetCenterAngle.
	''' </summary>
	Private Const MAXWIDTH As Integer = 4 * 20
	''' <summary>
	''' If the file cannot be opened, this returns False and leaves IsLoad and FileName untouched.
	''' The stream overload closes the stream it is given.
	''' </summary>
	Public Overloads Function Load(ByVal FileName As String, ByVal bResize As Boolean, ByVal bMulti As Boolean) As Boolean
		Dim fs As System.IO.FileStream
		Try
			fs = New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
		Catch ex As Exception
			Return False
		End Try
		Me.FileName = FileName
		Return Me.Load(fs, bResize, bMulti)
	End Function

	''' <summary>
	''' The local mSrcImage hides the field. The stream is closed and disposed whether or not
	''' decoding worked, so callers must not reuse it afterwards.
	''' </summary>
	Public Overloads Function Load(ByRef fs As System.IO.Stream, ByVal bResize As Boolean, ByVal bMulti As Boolean) As Boolean
		Dim mSrcImage As Bitmap = Nothing
		Try
			mSrcImage = Image.FromStream(fs)

			IsLoad = True
		Catch ex As Exception
			IsLoad = False
		End Try
		fs.Close()
		fs.Dispose()

		' When decoding fails, nothing past this point runs, so the previous image's BW and
		' profiles stay in place.
		If IsLoad = False Then Return False

		Dim result = Me.Load(mSrcImage, bResize, bMulti)
		' The decoded bitmap is disposed once the bitmap overload returns. The work image is a
		' separate New Bitmap, so later scans do not depend on it.
		mSrcImage.Dispose()

		Return result
	End Function

	''' <summary>
	''' Does the shared setup: resize, draw into a 24bpp work image, convert to the ink map, then
	''' build the line profiles. Each step reads the previous step's fields, so the order cannot
	''' change.
	''' </summary>
	Public Overloads Function Load(ByRef img As Bitmap, ByVal bResize As Boolean, ByVal bMulti As Boolean) As Boolean
		IsLoad = False
		If img Is Nothing Then Return False
		If mSrcImage IsNot Nothing Then mSrcImage.Dispose()
		Me.mSrcImage = CImageConv.GetImage(img, Imaging.PixelFormat.Format24bppRgb)

		Me.Width = img.Width
		Me.Height = img.Height
		' Example: a 1200x3000 image with DefaultHeight 1500 becomes Width CInt(1200 * 0.5) = 600
		' and Height 1500. A 1000x1400 image keeps its size.
		If bResize AndAlso Height >= DefaultHeight Then
			Me.Width = CInt(Me.Width * (DefaultHeight / Me.Height))
			Me.Height = DefaultHeight

		End If

		If mWorkImage IsNot Nothing Then mWorkImage.Dispose()
		mWorkImage = New Bitmap(Width, Height, Imaging.PixelFormat.Format24bppRgb)

		' The source is stretched into the work image, so all later coordinates refer to the
		' resized page, not the file's pixels.
		With Graphics.FromImage(mWorkImage)
			.DrawImage(img, New RectangleF(0, 0, Me.Width, Me.Height), New RectangleF(0, 0, img.Width, img.Height), GraphicsUnit.Pixel)

			.Dispose()
		End With
		Me.BitImage = CImageConv.GetBitImage(mWorkImage, mStride, mBitWide, Imaging.PixelFormat.Format24bppRgb)

		' BWLevel, BWChannel and bMulti are used only by this conversion in the code shown.
		Me.BW = CImageConv.GetBW(BitImage, Width, Height, mStride, mBitWide, BWLevel, BWChannel, bMulti)

		' Must follow GetBW, because it counts the BW array that was just built.
		Me.GetLiner(BW, Width, Height)

		IsLoad = True
		Return True
	End Function

	Public Overloads Function PreAnalyze(ByVal filename As String, ByVal bResize As Boolean, ByVal bMulti As Boolean) As Boolean
		If Me.Load(filename, bResize, bMulti) = False Then Return False

		Return Me.PreAnalyze()
	End Function

	Public Overloads Function PreAnalyze(ByRef fs As System.IO.Stream, ByVal bResize As Boolean, ByVal bMulti As Boolean) As Boolean
		If Me.Load(fs, bResize, bMulti) = False Then Return False

		Return Me.PreAnalyze()
	End Function

	'外枠・総ルビ・横組み小文字群認識
	Public Overloads Function PreAnalyze() As Boolean

		If IsLoad = False Then Return False

		' Blank gaps of up to PreMeltWidth pixels (50 by default) are joined, so lines of text
		' merge into one group instead of one group per line.
		PreGroupList = Me.MakeGroup(Me.PreMeltWidth)
		Me.MakePreTategaki(PreGroupList, True)

		Dim Angle As Single

		' The local Single hides the field and is not used. GetCenterAngle stores its results in
		' Me.Angle and Me.bAngle.
		Angle = Me.GetCenterAngle(PreGroupList)

		' The result says whether a skew angle was found, not whether the page loaded.
		Return Me.bAngle

	End Function

	''' <summary>
	''' ReDim gives fresh zeroed arrays on every call, so counts from an earlier image never add up.
	''' BW must hold at least w * h cells.
	''' </summary>
	Public Sub GetLiner(ByRef BW() As Boolean, ByVal w As Integer, ByVal h As Integer)
		ReDim HLiner(w - 1)
		ReDim VLiner(h - 1)
		Dim i As Integer
		Dim j As Integer
		For j = 0 To h - 1
			For i = 0 To w - 1
				If BW(i + j * w) Then
					HLiner(i) += 1
					VLiner(j) += 1
				End If
			Next
		Next

	End Sub

	''' <summary>
	''' Cuts the page into groups: runs of inked rows, joined over blank gaps of at most meltWidth, make
	''' bands, and each band is cut the same way by columns. Groups no larger than intDust are dropped. The
	''' last band (the first for 左右上), when NombreLimitH or lower, holds the page number: its first group
	''' centred in the middle third (中央下) or in a side third (左右) becomes Nombre.
	''' </summary>
	Public Function MakeGroup(ByVal meltWidth As Integer) As ArrayList
		Dim ret As New ArrayList
		' A limit of 1 makes any row with one ink pixel part of a band. Rows are then joined
		' across gaps of up to meltWidth.
		Dim rows As ArrayList = GetLinearHiLo(VLiner, 1, meltWidth)
		For i0 As Integer = 0 To rows.Count - 1
			Dim row As CLoHi = rows(i0)
			Dim band As New Rectangle(0, row.Lo, Width, row.Hi - row.Lo)
			Dim bands As New ArrayList
			' Limit 0 means no cap, so each column's full ink count inside the band is used.
			For Each col As CLoHi In GetLinearHiLo(LinearH(band, 0), 1, meltWidth)
				' GetMinRect scans Right and Bottom inclusively, so width Hi - Lo - 1 covers
				' exactly columns Lo to Hi - 1. If the area has no ink, it returns X = -1, which
				' the next test rejects.
				Dim rect As Rectangle = GetMinRect(New Rectangle(col.Lo, band.Top, col.Hi - col.Lo - 1, band.Height - 1))
				' GetMinRect's width and height are max minus min, so with intDust 2 a 1x1 speck
				' (0, 0) is dropped, while a 3-pixel-wide, 1-pixel-tall dash (2, 0) is kept.
				If rect.X >= 0 And (rect.Width >= intDust Or rect.Height >= intDust) Then
					' Adding 1 turns max-minus-min spans into pixel counts.
					bands.Add(New CGroup(New Rectangle(rect.X, rect.Y, rect.Width + 1, rect.Height + 1), CGroup.eGroupStatus.Text))
				End If
			Next
			' The band is checked only when the page has more than one band and this band is short
			' enough. For 左右上 it is the top band; for the other modes it is the bottom band.
			If rows.Count > 1 And band.Height <= NombreLimitH And i0 = If(NombreMode = eNombreMode.左右上, 0, rows.Count - 1) Then
				For Each group As CGroup In bands
					Dim cx As Integer = group.Rect.Left + group.Rect.Width \ 2
					' Two Booleans are compared. Example with Width 900: the middle third is 300
					' to 600, so in 中央下 a group centred at 450 is chosen, while in the 左右 modes a
					' group centred at 100 is chosen.
					If (cx > Width / 3 And cx < Width * 2 / 3) = (NombreMode = eNombreMode.中央下) Then
						group.GroupStatus = CGroup.eGroupStatus.Nombre
						Exit For
					End If
				Next
			End If
			' Groups are appended band by band from top to bottom, and left to right within a
			' band.
			ret.AddRange(bands)
		Next
		Return ret
	End Function

	''' <summary>
	''' Only Text groups get strips; all other groups end with an empty PreTategaki. Strips are
	''' added from the last column run to the first, giving right-to-left order.
	''' </summary>
	Public Sub MakePreTategaki(ByRef rPreGroup As ArrayList, ByVal bPreTateSplit As Boolean)
		Dim NextPreGroup As New ArrayList

		For Each mygroup As CGroup In rPreGroup
			With mygroup
				' Clearing first means repeated calls replace earlier strips instead of adding to
				' them.
				.PreTategaki.Clear()

				If .GroupStatus = CGroup.eGroupStatus.Text Then

					Dim RowLimit As Integer = 1		'横方向を見る縦1行
					Dim RowMelt As Integer = 0      '上下で白なし
					Dim cLineHi As ArrayList
					' With Limit 1, the counts stop at 2, so only whether a column has ink
					' matters. Melt 0 means columns separated by even one blank column become
					' separate strips.
					Dim linerH As UInt32() = LinearH(.Rect, RowLimit)
					cLineHi = GetLinearHiLo(linerH, RowLimit, RowMelt)
					If cLineHi.Count > 0 Then
						For i0 As Integer = cLineHi.Count - 1 To 0 Step -1
							Dim loHi As CLoHi = cLineHi(i0)
							Dim myRect As Rectangle
							myRect = New Rectangle(.Rect.Left + loHi.Lo, .Rect.Top, loHi.Length, .Rect.Height)
							If myRect.Width > 0 Then
								Dim myPreTate As New CPreTate(myRect)
								.PreTategaki.Add(myPreTate)

								' bLock False makes each character box as tight as its ink.
								' bCheckTeteYoko False keeps boxes of any shape.
								Me.ScanV(myRect, myPreTate.PreMojiList, False, False)
							End If
						Next
					End If

					'横方向を縦に再度見る

					If bPreTateSplit Then
						' Builds a count of strip widths from 0 to 80 and takes the most common
						' width in the range 1 to 80 as MaxPos. The strict < keeps the smaller
						' width on a tie.
						Dim limit As Integer = 4 * 20

						Dim sortayaka(limit) As Integer
						For Each myPreTate As CPreTate In .PreTategaki
							If myPreTate.Rect.Width <= limit Then
								sortayaka(myPreTate.Rect.Width) += 1
							End If
						Next
						Dim MaxCount As Integer = 0
						Dim MaxPos As Integer = 0

						For i As Integer = 1 To limit
							If MaxCount < sortayaka(i) Then
								MaxCount = sortayaka(i)
								MaxPos = i
							End If
						Next


						Dim myList As New ArrayList
						For Each myPreTate As CPreTate In .PreTategaki
							' For widths of 1 or more, the test holds only when the width is more
							' than twice MaxPos. Example: with MaxPos 20, a 46-wide strip is split
							' into two 23-wide halves, and a 40-wide strip is kept.
							If myPreTate.Rect.Width < (4 * 20) And Math.Abs(myPreTate.Rect.Width - MaxPos) > MaxPos Then
								' The right half is built and added before the left half, so the
								' list keeps its right-to-left order.
								Dim myRectAfter As New Rectangle(CInt(myPreTate.Rect.X + (myPreTate.Rect.Width / 2)), myPreTate.Rect.Y, CInt(myPreTate.Rect.Width / 2), myPreTate.Rect.Height)
								Dim myRectBefore As New Rectangle(myPreTate.Rect.X, myPreTate.Rect.Y, CInt(myPreTate.Rect.Width / 2), myPreTate.Rect.Height)

								Dim myTateAfter As New CPreTate(myRectAfter)
								Dim myTateBefore As New CPreTate(myRectBefore)
								myList.Add(myTateAfter)
								myList.Add(myTateBefore)

								' The halves are rescanned with bCheckTeteYoko True, which drops
								' boxes at least five times wider than tall.
								Me.ScanV(myRectAfter, myTateAfter.PreMojiList, False, True)
								Me.ScanV(myRectBefore, myTateBefore.PreMojiList, False, True)
							Else
								myList.Add(myPreTate)
							End If
						Next
						.PreTategaki.Clear()
						.PreTategaki = myList
					End If

				End If
			End With
		Next
	End Sub

	''' <summary>
	''' Returns runs where values are at least limit, as Lo and Hi with Hi being the first index
	''' past the run. A Nothing input, as LinearH gives for an empty rectangle, yields an empty
	''' list.
	''' </summary>
	Public Function GetLinearHiLo(ByRef srcLiner() As UInt32, ByVal limit As Integer, ByVal melt As Integer) As ArrayList
		Dim newAreaHiLo As New ArrayList

		If srcLiner Is Nothing Then Return newAreaHiLo

		Dim sec As Boolean = False
		Dim x As Integer
		Dim sx As Integer
		For x = 0 To UBound(srcLiner)
			If srcLiner(x) >= limit Then
				If sec = False Then
					sx = x
					sec = True
				End If
			Else
				If sec = True Then
					newAreaHiLo.Add(New CLoHi(sx, x))
					sec = False
				End If
			End If
		Next
		' A run that reaches the end is closed with Hi equal to the array length, because x has
		' passed UBound when the loop ends.
		If sec = True Then
			newAreaHiLo.Add(New CLoHi(sx, x))
		End If

		If melt = 0 Then
			Return newAreaHiLo
		Else
			If newAreaHiLo.Count <= 1 Then Return newAreaHiLo

			Dim MeltAreaHiLo As New ArrayList
			Dim loHi As CLoHi = newAreaHiLo(0)
			For x = 1 To newAreaHiLo.Count - 1
				Dim cLoHiEx As CLoHi = newAreaHiLo(x)
				' Example with melt 50: the runs [0,10), [15,30) and [100,120) give [0,30) (gap 5)
				' and [100,120) (gap 70). With a single run, or none, the list is returned before
				' this step.
				If cLoHiEx.Lo - loHi.Hi <= melt Then
					loHi.Hi = cLoHiEx.Hi
					If x = newAreaHiLo.Count - 1 Then
						MeltAreaHiLo.Add(loHi)
						Exit For
					End If
					Continue For
				Else
					MeltAreaHiLo.Add(loHi)
				End If
				loHi = cLoHiEx
				If x = newAreaHiLo.Count - 1 Then
					MeltAreaHiLo.Add(loHi)
					Exit For
				End If
			Next
			Return MeltAreaHiLo
		End If

	End Function

	''' <summary>
	''' Only strips of Text groups that are not marked bYokogaki are used. Each strip's own Angle
	''' and bAngle are overwritten. The mean counts only strips that produced an angle.
	''' </summary>
	Public Function GetCenterAngle(ByRef rGroupList As ArrayList) As Double
		Dim allAngle As Double = 0.0
		Dim cAngle As Integer = 0
		For Each grp As CGroup In rGroupList
			If grp.GroupStatus = CGroup.eGroupStatus.Text Then
				If grp.bYokogaki = True Then
					'横の場合は横方向が直で考える
				Else

					For Each prePut As CPreTate In grp.PreTategaki
						If prePut.Rect.Width > MAXWIDTH Then
							prePut.Angle = 0
							prePut.bAngle = False
						Else

							prePut.Angle = GetTateAngle(prePut)
							If prePut.bAngle Then
								allAngle += prePut.Angle
								cAngle += 1
							End If
						End If
					Next

				End If
			End If

		Next


		' With no usable strip, the angle is reset to 0, so an angle from an earlier page does not
		' carry over.
		If cAngle = 0 Then
			Me.Angle = 0
			Me.bAngle = False
			Return 0
		Else
			Me.Angle = allAngle / cAngle
			Me.bAngle = True
			Return allAngle / cAngle
		End If


	End Function

	''' <summary>
	''' Fits x = a + b * y through the character centres and returns atan(b) in degrees. The angle
	''' is positive when the strip drifts right going down; a drift of 1 pixel per 10 rows gives
	''' about 5.71.
	''' </summary>
	Public Function GetTateAngle(ByRef preTate As CPreTate) As Double

		Dim myPoint As Point() = GetTateCenterPoints(preTate)
		If myPoint Is Nothing Then
			preTate.Angle = 0
			preTate.bAngle = False
			Return 0
		End If

		Dim lim As Integer = UBound(myPoint)
		' lim is the count minus 1, so with AngleCalcChars 5 a strip needs at least 6 characters.
		If lim < AngleCalcChars Then
			preTate.Angle = 0
			preTate.bAngle = False
			Return 0	'計算さの5以下なら角度はなし
		End If
		' Row 0 holds the independent value (Y) and row 1 the fitted value (X), which is the
		' layout CurveFitting expects.
		Dim D(1, lim) As Double
		Dim K As Integer
		For K = 0 To lim
			D(1, K) = myPoint(K).X
			D(0, K) = myPoint(K).Y
		Next

		Dim ret() As Double
		ret = CurveFitting(D, 1)
		preTate.Angle = Math.Atan(ret(1)) * (180 / Math.PI)
		preTate.bAngle = True
		Return preTate.Angle
	End Function

	''' <summary>
	''' Centres of the character boxes, in order; Nothing when the column has none.
	''' </summary>
	Public Function GetTateCenterPoints(ByRef preTate As CPreTate) As Point()
		If preTate.PreMojiList.Count = 0 Then Return Nothing
		Dim ret(preTate.PreMojiList.Count - 1) As Point
		For i As Integer = 0 To preTate.PreMojiList.Count - 1
			Dim rect As Rectangle = preTate.PreMojiList(i)
			ret(i) = New Point(rect.X + rect.Width \ 2, rect.Y + rect.Height \ 2)
		Next
		Return ret
	End Function

	''' <summary>
	''' Least-squares polynomial of degree M: it builds the normal equations from sums of powers and
	''' solves them by Gauss-Jordan elimination without pivoting. Coefficients are returned lowest
	''' power first. Example: points (0,1), (1,3), (2,5) with M 1 give the equations 3a + 3b = 9 and
	''' 3a + 5b = 13, so the result is {1, 2}.
	''' </summary>
	Public Shared Function CurveFitting(ByVal D(,) As Double, ByVal M As Integer) As Double()
		Dim N As Integer = UBound(D, 2) + 1
		Dim A(,) As Double
		Dim a_inv As Double
		Dim a_w As Double

		Dim Y() As Double
		Dim X() As Double

		Dim ret(0) As Double

		Dim J As Integer
		Dim K As Integer
		Dim p As Integer

		' With too few points (M of N or more) or M of 0 or less, a one-element array holding 0 is
		' returned.
		If M <= 0 OrElse M >= N Then Return ret

		ReDim A(M, M + 1)   '連立方程式の行列
		ReDim Y(2 * M)
		ReDim X(M)

		ReDim ret(M)

		For J = 0 To N - 1
			For K = 0 To 2 * M
				' Y(K) is the sum of t^K for K up to 2M, and X(K) is the sum of t^K times the
				' value; together they fill the (M+1) x (M+2) augmented matrix.
				Y(K) += D(0, J) ^ K
			Next
			For K = 0 To M
				X(K) += D(0, J) ^ K * D(1, J)
			Next
		Next

		For J = 0 To M
			For K = 0 To M
				A(J, K) = Y(J + K)
			Next
			A(J, M + 1) = X(J)
		Next

		' Each pass scales the pivot row to 1 and removes that column from all other rows, leaving
		' the solution in the last column.
		For p = 0 To M   '掃き出し法(逆行列)
			a_inv = A(p, p)
			For K = p To M + 1
				A(p, K) = A(p, K) / a_inv
			Next
			For J = 0 To M
				If J <> p Then
					a_w = A(J, p)
					For K = p To M + 1
						A(J, K) = A(J, K) - a_w * A(p, K)
					Next
				End If
			Next
		Next

		For J = 0 To M
			ret(J) = A(J, M + 1)
		Next

		Return ret
	End Function

	''' <summary>
	''' Per-column ink counts inside the rectangle. Right and bottom are clipped to the image, but
	''' left and top are not. The array always has srcRect.Width entries, so clipped columns stay 0.
	''' A positive Limit stops counting a column at Limit + 1.
	''' </summary>
	Public Function LinearH(ByRef srcRect As Rectangle, ByVal Limit As Integer) As UInt32()
		If srcRect.Width = 0 Or srcRect.Height = 0 Then Return Nothing
		Dim x As Integer
		Dim y As Integer
		Dim i As Integer
		Dim j As Integer
		Dim ret(srcRect.Width - 1) As UInt32
		x = srcRect.Left
		y = srcRect.Top
		j = srcRect.Right - 1
		i = srcRect.Bottom - 1

		If j > Width - 1 Then j = Width - 1
		If i > Height - 1 Then i = Height - 1

		Dim cx As Integer
		Dim cy As Integer

		For cx = x To j
			For cy = y To i
				If BW(cx + cy * Width) = True Then
					ret(cx - x) += 1UI
					If Limit > 0 Then
						If ret(cx - x) > Limit Then Exit For
					End If
				End If
			Next
		Next

		Return ret

	End Function

	''' <summary>
	''' The same as LinearH, but with counts per row and an array length of srcRect.Height.
	''' </summary>
	Public Function LinearV(ByRef srcRect As Rectangle, ByVal Limit As Integer) As UInt32()
		If srcRect.Width = 0 Or srcRect.Height = 0 Then Return Nothing
		Dim x As Integer
		Dim y As Integer
		Dim i As Integer
		Dim j As Integer
		Dim ret(srcRect.Height - 1) As UInt32
		x = srcRect.Left
		y = srcRect.Top
		j = srcRect.Right - 1
		i = srcRect.Bottom - 1

		If j > Width - 1 Then j = Width - 1
		If i > Height - 1 Then i = Height - 1

		Dim cx As Integer
		Dim cy As Integer

		For cy = y To i
			For cx = x To j
				If BW(cx + cy * Width) = True Then
					ret(cy - y) += 1UI
					If Limit > 0 Then
						If ret(cy - y) > Limit Then Exit For
					End If
				End If
			Next
		Next

		Return ret

	End Function

	''' <summary>
	''' Walks rows from top to bottom. Inked rows extend the current box, and a blank row closes it
	''' and adds it to the list. Example: ink on rows 10-29 and 35-50 gives boxes 20 and 16 rows
	''' tall.
	''' </summary>
	Public Sub ScanV(ByVal srcRect As Rectangle, ByRef rColImageZoon As ArrayList, ByVal bLock As Boolean, ByVal bCheckTeteYoko As Boolean)
		Dim x As Integer
		Dim y As Integer
		Dim i As Integer
		Dim j As Integer
		Dim nx1 As Integer = -1
		Dim nx2 As Integer = -1
		Dim cx As Integer
		Dim ny1 As Integer = -1
		Dim ny2 As Integer = -1

		If srcRect.Width = 0 Or srcRect.Height = 0 Then Return

		x = srcRect.Left
		y = srcRect.Top
		j = srcRect.Right - 1
		i = srcRect.Bottom - 1

		If x < 0 Then x = 0
		If j > Width - 1 Then j = Width - 1
		If y < 0 Then y = 0
		If i > Height - 1 Then i = Height - 1

		Dim b0 As Boolean

		Dim cy As Integer
		For cy = y To i
			b0 = False

			For cx = x To j

				If BW(cx + cy * Width) Then
					b0 = True
					If nx1 = -1 OrElse nx1 > cx Then nx1 = cx
					If nx2 = -1 OrElse nx2 < cx Then nx2 = cx
				End If
			Next
			If b0 Then
				If ny1 = -1 OrElse ny1 > cy Then ny1 = cy
				If ny2 = -1 OrElse ny2 < cy Then ny2 = cy
			Else
				If nx1 = -1 Or nx2 = -1 Or ny1 = -1 Or ny2 = -1 Then
					'ここでなにもしないぜ
				Else
					If bLock Then
						' In bLock mode the box spans the whole scanned width. Its width is j - x,
						' one less than the column count.
						Dim Rect As New Rectangle(x, ny1, j - x, ny2 - ny1 + 1)
						' Boxes whose width is at least five times their height are dropped only
						' when bCheckTeteYoko is set.
						If (bCheckTeteYoko = False) OrElse (bCheckTeteYoko = True And Rect.Width / Rect.Height < 5.0) Then
							rColImageZoon.Add(Rect)
						End If
					Else
						Dim Rect As New Rectangle(nx1, ny1, nx2 - nx1 + 1, ny2 - ny1 + 1)
						If (bCheckTeteYoko = False) OrElse (bCheckTeteYoko = True And Rect.Width / Rect.Height < 5.0) Then
							rColImageZoon.Add(Rect)
						End If
					End If
				End If
				nx1 = -1
				nx2 = -1
				ny1 = -1
				ny2 = -1

			End If
		Next

		' A box still open at the bottom edge is added here; without this, ink touching the last
		' row would be lost.
		If nx1 = -1 Or nx2 = -1 Or ny1 = -1 Or ny2 = -1 Then
			'ここでなにもしないぜ
		Else
			If bLock Then
				Dim Rect As New Rectangle(x, ny1, j - x, ny2 - ny1 + 1)
				If (bCheckTeteYoko = False) OrElse (bCheckTeteYoko = True And Rect.Width / Rect.Height < 5.0) Then
					rColImageZoon.Add(Rect)
				End If
			Else
				Dim Rect As New Rectangle(nx1, ny1, nx2 - nx1 + 1, ny2 - ny1 + 1)
				If (bCheckTeteYoko = False) OrElse (bCheckTeteYoko = True And Rect.Width / Rect.Height < 5.0) Then
					rColImageZoon.Add(Rect)
				End If
			End If
		End If


	End Sub

	''' <summary>
	''' Like ScanV with the axes swapped: columns are walked from right to left and a blank column
	''' closes a box. In bLock mode the height is i - y. Any exception ends the scan, and boxes
	''' already added stay in the list.
	''' </summary>
	Public Sub ScanH(ByVal srcRect As Rectangle, ByRef rColImageZoon As ArrayList, ByVal bLock As Boolean)
		Dim x As Integer
		Dim y As Integer
		Dim i As Integer
		Dim j As Integer
		Dim nx1 As Integer = -1
		Dim nx2 As Integer = -1
		Dim cx As Integer
		Dim ny1 As Integer = -1
		Dim ny2 As Integer = -1

		If srcRect.Width = 0 Or srcRect.Height = 0 Then Return

		x = srcRect.Left
		y = srcRect.Top
		j = srcRect.Right - 1
		i = srcRect.Bottom - 1

		If x < 0 Then x = 0
		If j > Width - 1 Then j = Width - 1
		If y < 0 Then y = 0
		If i > Height - 1 Then i = Height - 1

		Try
			Dim cy As Integer
			Dim bh As Boolean
			'横からここまでの範囲でなんか探す

			For cx = j To x Step -1
				bh = False
				For cy = y To i
					If BW(cx + cy * Width) Then
						bh = True

						If ny1 = -1 OrElse ny1 > cy Then ny1 = cy
						If ny2 = -1 OrElse ny2 < cy Then ny2 = cy

					End If
				Next
				If bh Then
					If nx1 = -1 OrElse nx1 > cx Then nx1 = cx
					If nx2 = -1 OrElse nx2 < cx Then nx2 = cx
				Else
					If nx1 = -1 Or nx2 = -1 Or ny1 = -1 Or ny2 = -1 Then
						'ここでなにもしないぜ
					Else
						If bLock Then
							Dim myRect As New Rectangle(nx1, y, nx2 - nx1 + 1, i - y)
							rColImageZoon.Add(myRect)
						Else
							Dim myRect As New Rectangle(nx1, ny1, nx2 - nx1 + 1, ny2 - ny1 + 1)
							rColImageZoon.Add(myRect)
						End If
					End If
					nx1 = -1
					nx2 = -1
					ny1 = -1
					ny2 = -1

				End If
			Next

			If nx1 = -1 Or nx2 = -1 Or ny1 = -1 Or ny2 = -1 Then
				'ここでなにもしないぜ
			Else
				If bLock Then
					Dim myRect As New Rectangle(nx1, y, nx2 - nx1 + 1, i - y)
					rColImageZoon.Add(myRect)
				Else
					Dim myRect As New Rectangle(nx1, ny1, nx2 - nx1 + 1, ny2 - ny1 + 1)
					rColImageZoon.Add(myRect)
				End If
			End If
		Catch ex As Exception
		End Try
	End Sub

#Region "ノンブル関連"
	Public Function GetPreNombreRectangle() As Rectangle
		Return Me.GetNombreRect(Me.PreGroupList)
	End Function

	''' <summary>
	''' Returns the first group marked Nombre, or an all-zero Rectangle when none is marked.
	''' </summary>
	Public Function GetNombreRect(ByRef rGroupList As ArrayList) As Rectangle
		For Each group As CGroup In rGroupList
			If group.GroupStatus = CGroup.eGroupStatus.Nombre Then
				Return group.Rect
			End If
		Next
		Dim ret As New Rectangle
		Return ret
	End Function
	Public Function GetPreNombreGroup() As CGroup
		Return Me.GetNombreGroup(Me.PreGroupList)
	End Function

	Public Function GetNombreGroup(ByRef rGroupList As ArrayList) As CGroup
		For Each group As CGroup In rGroupList
			If group.GroupStatus = CGroup.eGroupStatus.Nombre Then
				Return group
			End If
		Next
		Return Nothing
	End Function


	Public Function GetPreWithoutNombreRectangle() As Rectangle
		Return Me.GetWithoutNombreRectangle(Me.PreGroupList)
	End Function

	''' <summary>
	''' Unions every group that is neither Nombre nor None. A width of 0 means nothing collected
	''' yet, so a zero-width first rectangle is replaced rather than united.
	''' </summary>
	Public Function GetWithoutNombreRectangle(ByRef rGroupList As ArrayList) As Rectangle
		Dim ret As New Rectangle(0, 0, 0, 0)
		For Each group As CGroup In rGroupList
			If group.GroupStatus <> CGroup.eGroupStatus.Nombre And group.GroupStatus <> CGroup.eGroupStatus.None Then
				If ret.Width = 0 Then
					ret = group.Rect
				Else
					ret = Rectangle.Union(ret, group.Rect)
				End If
			End If
		Next
		Return ret
	End Function
#End Region

#Region "本文"

	Public Function GetPreTextRectangle() As Rectangle
		Return Me.GetTextRectangle(Me.PreGroupList)
	End Function

	''' <summary>
	''' Only Text and Picture groups count; Nombre and any other status are left out.
	''' </summary>
	Public Function GetTextRectangle(ByRef rGroupList As ArrayList) As Rectangle
		Dim ret As New Rectangle(0, 0, 0, 0)
		For Each group As CGroup In rGroupList
			If group.GroupStatus = CGroup.eGroupStatus.Text Or group.GroupStatus = CGroup.eGroupStatus.Picture Then
				If ret.Width = 0 Then
					ret = group.Rect
				Else
					ret = Rectangle.Union(ret, group.Rect)
				End If
			End If
		Next
		Return ret
	End Function

#End Region

#Region "全体"

	Public Function GetPreRectangle() As Rectangle
		Return Me.GetRectangle(Me.PreGroupList)
	End Function

	''' <summary>
	''' Unions all groups whatever their status, giving the full inked area including the page
	''' number.
	''' </summary>
	Public Function GetRectangle(ByRef rGroupList As ArrayList) As Rectangle
		Dim ret As New Rectangle(0, 0, 0, 0)
		For Each group As CGroup In rGroupList
			If ret.Width = 0 Then
				ret = group.Rect
			Else
				ret = Rectangle.Union(ret, group.Rect)
			End If
		Next
		Return ret
	End Function

#End Region

#Region "外枠"

	''' <summary>
	''' Moves each edge inward, in the order left, right, top, bottom, until the line on that edge
	''' has more than limit ink pixels. Example: with limit 2, an edge stops only on a line with 3
	''' ink pixels. It returns Empty if two edges cross.
	''' </summary>
	Public Function GetMinRectEX(ByVal rSrcRectF As RectangleF, ByVal limit As Integer) As Rectangle
		If rSrcRectF.IsEmpty Then Return Nothing
		Dim myTop As Integer
		Dim myBottom As Integer
		Dim myLeft As Integer
		Dim myRight As Integer
		myLeft = rSrcRectF.Left
		myRight = rSrcRectF.Right
		myTop = rSrcRectF.Top
		myBottom = rSrcRectF.Bottom

		Dim y As Integer
		Dim x As Integer
		Dim myPos As Integer
		Dim myCount As Integer

		Do
			myCount = 0
			For y = myTop To myBottom
				myPos = myLeft + y * Me.Width
				If 0 <= myPos And myPos <= UBound(Me.BW) Then
					If BW(myPos) Then
						myCount += 1
						If myCount > limit Then Exit For
					End If
				End If
			Next
			If myCount > limit Then Exit Do
			myLeft += 1
			If myLeft > myRight Then Return Rectangle.Empty
		Loop
		Do
			myCount = 0
			For y = myTop To myBottom
				myPos = myRight + y * Me.Width
				If 0 <= myPos And myPos <= UBound(Me.BW) Then
					If BW(myPos) Then
						myCount += 1
						If myCount > limit Then Exit For
					End If
				End If
			Next
			If myCount > limit Then Exit Do
			myRight -= 1
			If myLeft > myRight Then Return Rectangle.Empty
		Loop
		Do
			myCount = 0
			For x = myLeft To myRight
				myPos = x + myTop * Me.Width
				If 0 <= myPos And myPos <= UBound(Me.BW) Then
					If BW(myPos) Then

						myCount += 1
						If myCount > limit Then Exit For
					End If
				End If
			Next
			If myCount > limit Then Exit Do
			myTop += 1
			If myTop > myBottom Then Return Rectangle.Empty
		Loop

		Do
			myCount = 0
			For x = myLeft To myRight
				myPos = x + myBottom * Me.Width
				If 0 <= myPos And myPos <= UBound(Me.BW) Then
					If BW(myPos) Then
						myCount += 1
						If myCount > limit Then Exit For
					End If
				End If
			Next
			If myCount > limit Then Exit Do
			myBottom -= 1
			If myTop > myBottom Then Return Rectangle.Empty
		Loop

		' FromLTRB gives width right - left, so the last ink column and row found are not inside
		' the result.
		Return Rectangle.FromLTRB(myLeft, myTop, myRight, myBottom)

	End Function

	''' <summary>
	''' Single values are converted to Integer before the scan, and the result is converted back.
	''' </summary>
	Public Function GetMinRect(ByVal rSrcRectF As RectangleF) As RectangleF
		Dim rect = GetMinRect(New Rectangle(rSrcRectF.X, rSrcRectF.Y, rSrcRectF.Width, rSrcRectF.Height))
		Dim retF As New RectangleF(rect.X, rect.Y, rect.Width, rect.Height)
		Return retF
	End Function

	''' <summary>
	''' Bounding box of ink over Left to Right and Top to Bottom inclusive. Width and height are max
	''' minus min, not counts. With no ink the result is (-1, -1, 0, 0).
	''' </summary>
	Public Function GetMinRect(ByVal rSrcRect As Rectangle) As Rectangle
		Dim myLeft As Integer = -1
		Dim myRight As Integer = -1
		Dim myTop As Integer = -1
		Dim myBottom As Integer = -1

		Dim x As Integer
		Dim y As Integer

		Dim myPos As Integer
		For x = rSrcRect.Left To rSrcRect.Right
			For y = rSrcRect.Top To rSrcRect.Bottom
				myPos = x + y * Me.Width
				If 0 <= myPos And myPos <= UBound(Me.BW) Then
					If BW(myPos) Then
						If myLeft = -1 OrElse myLeft > x Then myLeft = x
						If myTop = -1 OrElse myTop > y Then myTop = y
						If myRight = -1 OrElse myRight < x Then myRight = x
						If myBottom = -1 OrElse myBottom < y Then myBottom = y
					End If
				End If
			Next
		Next


		Dim ret As New Rectangle(myLeft, myTop, myRight - myLeft, myBottom - myTop)

		Return ret
	End Function

	''' <summary>
	''' Starts from the rectangle shrunk by rLine on every side, then grows it to cover the ink box.
	''' Example: (10,10,100,50) with rLine 5 gives 15..105 by 15..55, and ink starting at x 12 moves
	''' the left edge to 12. The result counts pixels inclusively.
	''' </summary>
	Public Function GetMinRect(ByVal rSrcRect As Rectangle, ByVal rLine As Integer) As Rectangle
		Dim bLeft As Integer = rSrcRect.Left + rLine
		Dim bRight As Integer = rSrcRect.Right - rLine
		Dim bTop As Integer = rSrcRect.Top + rLine
		Dim bBottom As Integer = rSrcRect.Bottom - rLine

		Dim Rect As Rectangle = Me.GetMinRect(rSrcRect)

		If bLeft > Rect.Left Then bLeft = Rect.Left
		If bRight < Rect.Right Then bRight = Rect.Right
		If bTop > Rect.Top Then bTop = Rect.Top
		If bBottom < Rect.Bottom Then bBottom = Rect.Bottom
		If bRight < bLeft Then bRight = bLeft
		If bBottom < bTop Then bBottom = bTop
		Dim ret As New Rectangle(bLeft, bTop, bRight - bLeft + 1, bBottom - bTop + 1)
		Return ret

	End Function
#End Region

#Region "MaxRect"
	Public Function GetMaxRect(ByVal rSrcRectF As RectangleF) As RectangleF
		Dim rect = GetMaxRect(New Rectangle(rSrcRectF.X, rSrcRectF.Y, rSrcRectF.Width, rSrcRectF.Height))
		Dim retF As New RectangleF(rect.X, rect.Y, rect.Width, rect.Height)
		Return retF
	End Function

	''' <summary>
	''' Down is added to the width, not the height, before growing.
	''' </summary>
	Public Function GetMaxRect(ByVal rSrcRect As Rectangle, ByVal Down As Integer) As Rectangle
		With rSrcRect
			Dim myRectEx As New Rectangle(.X, .Y, .Width + Down, .Height)

			Return GetMaxRect(myRectEx)
		End With
	End Function

	''' <summary>
	''' Grows each edge outward, in the order left, right, top, bottom, while the next line outside
	''' holds any ink. The start uses Right as inclusive but Bottom - 1, and the result adds 1 to
	''' both spans.
	''' </summary>
	Public Function GetMaxRect(ByVal rSrcRect As Rectangle) As Rectangle
		'かこめ
		Dim lHit As Boolean
		Dim left As Integer = rSrcRect.Left
		Dim right As Integer = rSrcRect.Right
		Dim top As Integer = rSrcRect.Top
		Dim bottom As Integer = rSrcRect.Bottom - 1
		Dim x As Integer
		Dim y As Integer
		Dim myPos As Integer

		Do
			x = left - 1

			lHit = False       '左が1つもない


			For y = top To bottom
				myPos = x + y * Me.Width
				' An index outside the BW array ends the check of that line with no hit, which
				' stops growth at the array's ends.
				If Not (0 <= myPos And myPos <= UBound(Me.BW)) Then Exit For
				If BW(myPos) Then
					lHit = True
					Exit For
				End If
			Next
			If lHit Then left = x
		Loop While lHit

		Do
			x = right + 1

			lHit = False       '右が1つもない

			For y = top To bottom
				myPos = x + y * Me.Width
				If Not (0 <= myPos And myPos <= UBound(Me.BW)) Then Exit For
				If BW(myPos) Then
					lHit = True
					Exit For
				End If
			Next
			If lHit Then right = x
		Loop While lHit

		Do
			y = top - 1

			lHit = False       '上が1つもない

			For x = left To right
				myPos = x + y * Me.Width
				If Not (0 <= myPos And myPos <= UBound(Me.BW)) Then Exit For
				If BW(myPos) Then
					lHit = True
					Exit For
				End If
			Next
			If lHit Then top = y
		Loop While lHit

		Do
			y = bottom + 1

			lHit = False
			For x = left To right
				myPos = x + y * Me.Width
				If Not (0 <= myPos And myPos <= UBound(Me.BW)) Then Exit For
				If BW(myPos) Then
					lHit = True
					Exit For
				End If
			Next
			If lHit Then bottom = y
		Loop While lHit

		Dim ret As New Rectangle(left, top, right - left + 1, bottom - top + 1)
		Return ret
	End Function

#End Region

End Class
