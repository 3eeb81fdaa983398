''' <summary>
''' Parses one space-separated block of lathe NC code and carries it out by driving the shared
''' moveType mover. The constructor runs doCmdLine, which turns each word into state: it resolves
''' macro values, records the modal G code, feed, spindle speed, target diameter and length, and
''' swaps the tool. Main then runs subprogram calls, thread lead, G28 and G50, and turns the modal
''' code into one or more moveType moves, or hands the block to the G65, G70–G76 cycle classes. The
''' modal fields are Shared, so they persist from one block's instance to the next, and Esp is
''' checked between moves to abandon the remaining ones.
''' </summary>
Public Class Line_Gsk980
	Public LineAr() As String
	Public cmdLine As String
	Public Shared mG_1 As String = "00" '当前G指令
	Public Shared mG_98 As String '当前G98/G99 指令
	Public Shared mF As Single
	Public Shared mS As Int16
	Public Shared mD As Single
	Public Shared mL As Single
	Public Shared mR As Single
	Public Shared MEnd As Boolean
	Public Shared M98 As Boolean
	Public Shared isG70 As Boolean
	Public Shared isG65 As Boolean
	Public Shared isG65_Oi As Boolean
	Public Shared GOther As String = "" '保存不是 00,01....的指令.
	Public Shared G7X As Int16 = 0
	Public Tnext As String = "01"
	Friend clsG71_1 As New ClsG71
	Friend clsG71_1a As New ClsG71_980TDb
	Friend clsG72_1 As New ClsG72
	Friend clsG72_1a As New ClsG72_980TDb
	Friend clsG73_1 As New ClsG73
	Sub New()

	End Sub
	Sub New(ByVal _cmdLine As String)
		cmdLine = _cmdLine
		doCmdLine()
	End Sub

	Public Overridable Sub doCmdLine()
		' LineAr is filled before the early return below, so a read-only macro assignment block
		' still leaves its words available to Main.
		LineAr = Split(cmdLine, " ")
		If ncType = 2 AndAlso (Left(cmdLine, 1) = "#" And InStr(cmdLine, "=") > 0) Then Return '宏管道程序块只读
		Dim i, i2 As Int16
		Dim xNumStr As String
		For i = 0 To UBound(LineAr)
			If LineAr(i) = "" Then Continue For
			'发那科宏程序
			If ncType = 2 Then
				If LineAr(i) = "WHILE" Or LineAr(i) = "ENDW" Or LineAr(i) = "IF" Or LineAr(i) = "ENDIF" Or LineAr(i) = "ELSE" Then
					Return
				End If
			End If
			' The text after the address letter, e.g. "X30.5" gives "30.5", is what every branch
			' below parses.
			xNumStr = LineAr(i).Substring(1)
			If Left(xNumStr, 1) = "#" Or Left(xNumStr, 2) = "[#" Or Left(xNumStr, 2) = "[-" Then '有宏变量...
				If LineAr(i)(0) = "X" Or LineAr(i)(0) = "Z" Or LineAr(i)(0) = "R" Or LineAr(i)(0) = "U" Or LineAr(i)(0) = "W" Or LineAr(i)(0) = "F" Or LineAr(i)(0) = "I" Then
					'急停.宏的一些代码 
					If ncType = 0 Or ncType = 5 Or ncType = 6 Then
						' For ncType 0, 5 or 6 the word is taken as "#" plus a number, e.g.
						' "X#105" gives 105.
						i2 = CInt(xNumStr.Substring(1))
					End If

					If ncType = 2 Or ncType = 4 Then
						' Mid drops the first and last characters, so a bracketed expression such
						' as "[#1+2]" reaches myCal as "#1+2", and the computed result replaces
						' the word's text.
						Dim str As String = Mid(xNumStr, 2, xNumStr.Length - 2)
						Dim calc As myCal = New myCal
						calc.strFamular = str
						calc.calMain()
						xNumStr = CStr(calc.result)
						calc = Nothing
					End If
					If ncType = 0 Or ncType = 5 Or ncType = 6 Then
						Dim r As Int16
						' Integer division then multiplication keeps only the hundreds, so i2 − r
						' is the last two digits: 105 − 100 indexes hzV at 5.
						r = i2 \ 100 * 100
						xNumStr = hzV(i2 - r)
					ElseIf ncType = 4 Then
					End If
				End If
			End If
			Select Case LineAr(i)(0)
				Case "G"
					findG(xNumStr)
				Case "T"
					' A four-digit word takes its first two digits as the tool, e.g. T0303 gives
					' "03". A shorter word becomes "0" plus its first digit, so T3 also gives
					' "03".
					Select Case xNumStr.Length
						Case 4
							Tnext = Left(xNumStr, 2)
						Case 1, 2, 3
							Tnext = "0" & Left(xNumStr, 1)
					End Select
					' changeTool is skipped when the tool is already current, so the drawing is
					' not redone.
					If Tnext = mT Then Continue For
					changeTool(Tnext)
				Case "X"
					' On a G50 line, X and Z set the coordinate system and are read by doG50
					' itself, so they must not become move targets.
					If GOther = "50" Then Continue For
					Dnext = xNumStr
					mD = xNumStr
				Case "Z"
					If GOther = "50" Then Continue For
					Lnext = xNumStr
					mL = xNumStr
				Case "R"
					mR = xNumStr
				Case "U"
					' While a G7X cycle is pending, U and W on the line do not move the target
					' position.
					If G7X <> 0 Then Continue For
					If GOther = "50" Then Continue For
					' U and W are incremental: with Dnow 40, U-4 gives a target of 36.
					Dnext = CSng(xNumStr) + Dnow
					mD = CSng(xNumStr) + Dnow
				Case "W"
					If G7X <> 0 Then Continue For
					If GOther = "50" Then Continue For
					Lnext = CSng(xNumStr) + Lnow
					mL = CSng(xNumStr) + Lnow
				Case "M"
					If LineAr(i) = "M30" Or LineAr(i) = "M02" Then endPrg = True : Return
				Case "F"
					mF = CSng(xNumStr)
				Case "S"
					mS = CInt(xNumStr)
			End Select
		Next
	End Sub
	''' <summary>
	''' Erases the old tool at the current position, switches mT, then draws the new one there. The
	''' picture refresh is skipped in high-speed mode.
	''' </summary>
	Sub changeTool(ByVal t As String)
		frmMain.clstool1.hideTool(mT, Dnow, Lnow)
		mT = t
		frmMain.clstool1.showTool(mT, Dnow, Lnow) : If highSpeed = False Then frmMain.PictureBox1.Refresh()
	End Sub

	Public Overridable Sub findG(ByVal Gcode As String)
		Select Case Gcode
			Case "00", "0"
				mG_1 = "00"
			Case "01", "1"
				mG_1 = "01"
			Case "02", "2"
				mG_1 = "02"
			Case "03", "3"
				mG_1 = "03"
			Case "32", "90", "92", "94", "80", "81", "82"
				' For ncType 2 and 3, G94 and G95 set feed per minute and per revolution, the
				' modes Main reads as 98 and 99.
				If Gcode = "94" And (ncType = 2 Or ncType = 3) Then mG_98 = "98" Else mG_1 = Gcode
			Case "98", "99"
				mG_98 = Gcode
			Case "94", "95"
				If ncType = 2 Or ncType = 3 Then mG_98 = "99"
			Case "71", "72", "73", "75", "76"
				G7X = CInt(Gcode)
			Case "70"
				isG70 = True
			Case "65"
				If ncType <> 4 Then
					isG65 = True
				Else
					isG65_Oi = True
				End If

			Case 28, 30
				GOther = "28"
			Case 50
				GOther = "50"
		End Select
		' This runs for every G word parsed, so an R set earlier survives only if the modal code
		' is 90, 92 or 94. An R written after the G word on the same line is set afterwards and is
		' kept.
		If mG_1 <> "90" And mG_1 <> "92" And mG_1 <> "94" Then mR = 0

	End Sub
	Overridable Sub Main()
		LineAr = Split(cmdLine, " ")
		For i As Int16 = 0 To UBound(LineAr)
			Select Case LineAr(i)
				Case "M98"
					Dim xNumStr As String
					Dim prgNum As Int16
					Dim O_No_Macro As String
					' k counts the whole P word. For P00031234, prgNum is 3 and the name is
					' "O1234". P1234 runs O1234 once, and P5 is padded to "O0005".
					If Left(LineAr(i + 1), 1) = "P" Then
						xNumStr = LineAr(i + 1).Substring(1)
						Dim k As Integer
						k = LineAr(i + 1).Length

						If k > 5 Then
							prgNum = CInt(Left(xNumStr, xNumStr.Length - 4))
							O_No_Macro = "O" & Right(xNumStr, 4)
						ElseIf k = 5 Then
							prgNum = 1
							O_No_Macro = "O" & xNumStr
						ElseIf k = 4 Then
							prgNum = 1
							O_No_Macro = "O0" & xNumStr
						ElseIf k = 3 Then
							prgNum = 1
							O_No_Macro = "O00" & xNumStr
						ElseIf k = 2 Then
							prgNum = 1
							O_No_Macro = "O000" & xNumStr
						End If
					End If
					frmMain.subPrg_980_1 = New subPrg_980
					frmMain.subPrg_980_1.prgTimes = prgNum
					frmMain.subPrg_980_1.prgName = O_No_Macro
					frmMain.subPrg_980_1.main() '调用子程序
				Case "M99"
					If M98 = False Then
						frmMain.frmPrg1.runNumber = -1 '程序回到开头
					End If
			End Select


			If mG_1 = "32" Or mG_1 = "92" Then '车螺纹
				If LineAr(i)(0) = "F" Then moveType.Fm = CSng(LineAr(i).Substring(1))
				If LineAr(i)(0) = "I" Then moveType.Fm = (25.4) / CSng(LineAr(i).Substring(1)) '1英寸=25.4毫米
			End If

		Next


		' G28/G30 and G50 are handled entirely by their own routines and skip all interpolation
		' below.
		Select Case GOther
			Case "28", "30"
				doG28() : Return
			Case "50"
				doG50() : Return
		End Select

		If mG_1 <> "32" And mG_1 <> "92" Then
			If mG_98 = "98" Then moveType.Fm = mF
			' In per-revolution mode the feed becomes a rate: F0.2 at S500 gives 100.
			If mG_98 = "99" Then moveType.Fm = mF * mS
		End If

		'选择插补方式...
		If Dnow <> Dnext Or Lnow <> Lnext Then
			' When no G71/G72 cycle output is in progress, a pending cycle or G70 jumps straight
			' to cycle handling instead of a plain move.
			If ClsG71.outG71 = False And ClsG71.outG72 = False And ClsG71_980TDb.outG71 = False Then
				If G7X > 0 Or isG70 Then GoTo It_is_G70
			End If

			If isG65 Then GoTo It_is_G70
			Select Case mG_1
				Case "00", "01", "02", "03"
					moveType.mvType = CInt(mG_1)
					' Rc is set only for a positive R. mR is cleared after the move so the radius
					' is not reused by a later block.
					If mR > 0 Then moveType.Rc = mR
					moveType.main()
					mR = 0

				Case "32"
					moveType.mvType = 4
					moveType.mS = mS
					If mS <= 0 Then
						MsgBox("车螺纹必须有适当的主轴转速。")
						Exit Sub
					End If
					moveType.main()

				Case "90"
					If mR <> 0 Then
						' The taper R is a radius while X is a diameter, so it is doubled: X30 R-2
						' gives a start diameter of 26.
						Dnext = mD + mR * 2
					End If
					Dim oDnext, oLnext As Single
					' The start point is saved so the cycle can return to it. The four legs are: a
					' rapid in X at the start Z, a cut to (mD, mL), a feed back out to the start
					' diameter, and a rapid back to the start Z.
					oDnext = Dnow : oLnext = Lnow
					moveType.mvType = 0
					moveType.Lnext = Lnow
					moveType.main()

					If Esp = True Then Exit Sub

					moveType.mvType = 1
					moveType.Lnext = mL
					moveType.Dnext = mD
					moveType.main()

					If Esp = True Then Exit Sub

					moveType.mvType = 1
					moveType.Dnext = oDnext
					moveType.main()

					If Esp = True Then Exit Sub

					moveType.mvType = 0
					moveType.Lnext = oLnext
					moveType.main()

					If Esp = True Then Exit Sub

				Case "94"
					If mR <> 0 Then
						' The G94 face cycle runs the same four legs with the axes swapped. R acts
						' on Z, so it is added undoubled.
						Lnext = mL + mR
					End If
					Dim oDnext, oLnext As Single
					oDnext = Dnow : oLnext = Lnow
					moveType.mvType = 0
					moveType.Dnext = Dnow
					moveType.main()

					If Esp = True Then Exit Sub

					moveType.mvType = 1
					moveType.Dnext = mD
					moveType.Lnext = mL
					moveType.main()

					If Esp = True Then Exit Sub

					moveType.mvType = 1
					moveType.Lnext = oLnext
					moveType.main()

					If Esp = True Then Exit Sub

					moveType.mvType = 0
					moveType.Dnext = oDnext
					moveType.main()

					If Esp = True Then Exit Sub

				Case "92"
					doG92()

			End Select

		End If

It_is_G70:
		If G7X > 0 Then
			Select Case G7X
				Case 71
					' G71 uses the 980TDb variant, while G72 and G73 use the plain classes. Each
					' starts only if G70 is not pending and its output flag is clear.
					If isG70 = False And ClsG71_980TDb.outG71 = False Then clsG71_1a.main()
				Case 72
					If isG70 = False And ClsG71.outG72 = False Then clsG72_1.main()
				Case 73
					If isG70 = False And ClsG71.outG71 = False Then clsG73_1.main()
					' G7X is cleared for 75 and 76 but kept for 71, 72 and 73 (cleared on a stop), and
					' the G70 branch below reads it to pick the finishing class.
					If reset Or Esp Then G7X = 0
				Case 75
					Dim clsG75_1 As New ClsG75
					clsG75_1.main()
					G7X = 0
					' G75 and G76 finish in one call, so the program line advances here. Inside a
					' subprogram, the main counter is set from the subprogram's counter.
					If M98 = False Then frmMain.frmPrg1.runNumber += 1
					If M98 = True Then frmMain.frmPrg1.runNumber = frmMain.frmPrg_sub.runNumber + 1
				Case 76
					Dim clsG76_1 As New ClsG76
					clsG76_1.main()
					G7X = 0
					If M98 = False Then frmMain.frmPrg1.runNumber += 1
					If M98 = True Then frmMain.frmPrg1.runNumber = frmMain.frmPrg_sub.runNumber + 1
			End Select
		End If

		If isG70 = True Then
			' G70 picks its finishing class from the G7X value kept by the roughing cycle, then
			' clears both flags.
			If G7X = "71" Then clsG71_1a.G70()
			If G7X = "72" Then clsG72_1.G70()
			If G7X = "73" Then clsG73_1.G70()
			G7X = 0
			isG70 = False
		End If

		If isG65 = True Then
			Dim g65IsFinish As New ClsG65
			g65IsFinish.cmdLine = LineAr
			g65IsFinish.doCmdLn()

			g65IsFinish.main()
			If g65IsFinish.Skip Then
				' On a jump, the target line, one less than gotoIndex, goes to the main or the
				' subprogram counter, chosen by M98.
				If M98 = False Then frmMain.frmPrg1.runNumber = g65IsFinish.gotoIndex - 1
				If M98 = True Then frmMain.frmPrg_sub.runNumber = g65IsFinish.gotoIndex - 1
			End If

			isG65 = False

			g65IsFinish.Skip = False
			mR = 0

		End If

	End Sub

	''' <summary>
	''' Thread cycle: a rapid to the start diameter (offset by 2R when tapered), a threaded cut to
	''' (mD, mL), then rapids back out in X and then in Z. The spindle check comes after the first
	''' rapid, so that move still happens with S0.
	''' </summary>
	Shared Sub doG92()
		If mR <> 0 Then
			Dnext = mD + mR * 2
		Else
			Dnext = mD
		End If
		Dim oDnext, oLnext As Single
		oDnext = Dnow : oLnext = Lnow
		moveType.mvType = 0
		moveType.Lnext = Lnow
		moveType.main()

		If Esp = True Then Exit Sub

		moveType.mvType = 4
		moveType.mS = mS

		If mS <= 0 Then
			MsgBox("车螺纹必须有适当的主轴转速。")
			Exit Sub
		End If

		moveType.Lnext = mL
		moveType.Dnext = mD

		moveType.main()

		If Esp = True Then Exit Sub

		moveType.mvType = 0
		moveType.Dnext = oDnext
		moveType.main()

		If Esp = True Then Exit Sub

		moveType.mvType = 0
		moveType.Lnext = oLnext
		moveType.main()

	End Sub
	''' <summary>
	''' Moves through the intermediate point (absolute X/Z, or U/W added to the current position)
	''' and then to the reference point. An axis left out holds its position for both legs. GOther
	''' is cleared only when no stop occurred.
	''' </summary>
	Protected Sub doG28()
		Dim xNumStr As String
		Dim zNumStr As String
		Dim uNumStr As String
		Dim wNumStr As String
		xNumStr = "" : zNumStr = "" : uNumStr = "" : wNumStr = ""
		Dim i As Int16
		For i = 0 To UBound(LineAr)
			If Left(LineAr(i), 1) = "X" Then xNumStr = LineAr(i).Substring(1)
			If Left(LineAr(i), 1) = "Z" Then zNumStr = LineAr(i).Substring(1)
			If Left(LineAr(i), 1) = "U" Then uNumStr = LineAr(i).Substring(1)
			If Left(LineAr(i), 1) = "W" Then wNumStr = LineAr(i).Substring(1)
		Next

		moveType.mvType = 0
		If xNumStr <> "" And zNumStr <> "" Then
			moveType.Lnext = CDbl(zNumStr)
			moveType.Dnext = CDbl(xNumStr)
			moveType.main()

			If Esp = True Then Exit Sub

			moveType.Dnext = frmMain.Dref
			moveType.Lnext = frmMain.Lref
			moveType.main()

		End If

		If zNumStr = "" And xNumStr <> "" Then
			moveType.Lnext = moveType.Lnow
			moveType.Dnext = CDbl(xNumStr)
			moveType.main()

			If Esp = True Then Exit Sub

			moveType.Dnext = frmMain.Dref
			moveType.Lnext = moveType.Lnow
			moveType.main()

		End If

		If xNumStr = "" And zNumStr <> "" Then
			moveType.Dnext = moveType.Dnow
			moveType.Lnext = CDbl(zNumStr)
			moveType.main()

			If Esp = True Then Exit Sub

			moveType.Lnext = frmMain.Lref
			moveType.Dnext = moveType.Dnow
			moveType.main()

		End If

		If uNumStr <> "" And wNumStr <> "" Then
			moveType.Lnext = CDbl(wNumStr) + moveType.Lnow
			moveType.Dnext = CDbl(uNumStr) + moveType.Dnow
			moveType.main()

			If Esp = True Then Exit Sub

			moveType.Dnext = frmMain.Dref
			moveType.Lnext = frmMain.Lref
			moveType.main()

		End If

		If wNumStr = "" And uNumStr <> "" Then
			moveType.Lnext = moveType.Lnow
			moveType.Dnext = CDbl(uNumStr) + moveType.Dnow
			moveType.main()

			If Esp = True Then Exit Sub

			moveType.Dnext = frmMain.Dref
			moveType.Lnext = moveType.Lnow
			moveType.main()

		End If

		If uNumStr = "" And wNumStr <> "" Then
			moveType.Dnext = moveType.Dnow
			moveType.Lnext = CDbl(wNumStr) + moveType.Lnow
			moveType.main()
			If Esp = True Then Exit Sub
			moveType.Lnext = frmMain.Lref
			moveType.Dnext = moveType.Dnow
			moveType.main()
		End If

		If Esp = True Then Exit Sub
		GOther = ""
	End Sub
	Protected Sub doG50()
		Dim xNumStr As String
		Dim zNumStr As String
		Dim uNumStr As String
		Dim wNumStr As String
		xNumStr = "" : zNumStr = "" : uNumStr = "" : wNumStr = ""
		Dim i As Int16
		Dim editV As Double
		For i = 0 To UBound(LineAr)
			If Left(LineAr(i), 1) = "X" Then xNumStr = LineAr(i).Substring(1) '工件坐标系位置
			If Left(LineAr(i), 1) = "Z" Then zNumStr = LineAr(i).Substring(1)
			If Left(LineAr(i), 1) = "U" Then uNumStr = LineAr(i).Substring(1)
			If Left(LineAr(i), 1) = "W" Then wNumStr = LineAr(i).Substring(1)
		Next
		'G50 Z170
		If zNumStr <> "" Then
			' Z sets the current length. With Lnow 200 and G50 Z170, editV is 30, which is added
			' to offL and subtracted from the displayed value and from Lnext.
			editV = Lnow - zNumStr
			frmMain.offL += editV
			frmMain.txtLnow.Text = CDbl(frmMain.txtLnow.Text) - editV
			Lnow = CDbl(zNumStr)
			Lnext = Lnext - editV
		End If
		'G50 W30
		If wNumStr <> "" Then
			' W shifts by its negative, so W30 gives editV −30 and raises Lnow and Lnext by 30.
			editV = wNumStr * -1
			frmMain.offL += editV
			frmMain.txtLnow.Text = CDbl(frmMain.txtLnow.Text) - editV
			Lnow = Lnow - editV
			Lnext = Lnext - editV
		End If
		GOther = ""
	End Sub
End Class
