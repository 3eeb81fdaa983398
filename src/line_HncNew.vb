' Interprets one parsed block of a lathe NC program and drives the simulated move. Main runs each
' step in turn: subprogram calls, any pending G50/G51 offset change, macro keywords, then findG.
' findG sets the modal motion code mG_1, or the one-block code GOther and the cycle number G7X.
' Main then works out the target Dnext/Lnext and sends it to moveType, a cycle helper or an offset
' routine. Shared fields such as GOther, G7X, tm, donetm and the run numbers keep their values
' from one block to the next.
Option Strict Off
Option Explicit On
Public Class line_HncNew
    Inherits lineAll

    Public Shared isG70, isG65, isG65_Oi As Boolean
    Private clsG71_1 As New ClsG71
    Private clsG71_1a As New ClsG71_980TDb
    Private clsG72_1 As New ClsG72
    Private clsG72_1a As New ClsG72_980TDb
    Private clsG73_1 As New ClsG73
    Public Shared GOther As String = ""
    Public Shared G7X As Short = Nothing
    Public Shared MEnd As Boolean
    Public Shared M98 As Boolean ' when this define = true, _ 
    'means need do m99 go back to main program go on do main program(退出子程序), _ 
    'main program find M98 then set define n=n+1 to go sub program(调用子程序).
    Public Shared donetm, tm As Short
    ''' <summary>
    ''' oldRunnumber is the caller's line to return to, and newRunnumber is the line just before the
    ''' subprogram start, kept so M99 can repeat the subprogram.
    ''' </summary>
    Public Shared oldRunnumber, newRunnumber As Short
    ''' <summary>
    ''' These flags are set by a G50 or G51 block and acted on at the start of a later Main call of
    ''' this object whose block has a T word.
    ''' </summary>
    Private readyDoG50, readyDoG51 As Boolean
    Dim moveW As Double

    Public Overridable Sub Main()
        Dim f As Single
        G90Per = 2
        ' GOther is cleared on every block, so codes such as G28, G50 or G7x affect only their own
        ' block, while mG_1 stays modal.
        GOther = ""

        Select Case strM
            Case "98", "99", "97"
                DoM98(cmdLine)
            Case Else
        End Select

        ' Offset changes wait for a T word, and the pending G51 shift is applied before the G50
        ' reset.
        If strT <> "" Then
            If readyDoG51 Then
                doG51()
            End If
            If readyDoG50 Then
                doG50()
            End If
        End If

        Select Case keyWord
            Case "GetV"
                macroHzNew.getVvalue(cmdLine)
                Exit Sub
            Case "IF"
                macroHzNew.DoIf(cmdLine)
                Exit Sub
            Case "ELSE"
                macroHzNew.DoElse()
                Exit Sub
            Case "WHILE"
                macroHzNew.DoWhile(cmdLine)
                Exit Sub
            Case "ENDW"
                macroHzNew.DoEndW()
                Exit Sub
            Case Else
        End Select

        ' findG has to run before the coordinate step, because a G28, G50, G51, G92 or G7x code
        ' fills GOther and skips it.
        If strG <> "" Then findG(strG)

        If GOther = "" Then
            ' X and Z are absolute, and a bracketed value is sent to lookV as an expression. U and
            ' W are applied afterwards as increments, so X20 U2 gives Dnext 22.
            If strX <> "" And IsNumeric(strX) Then Dnext = CType(strX, Single) : mD = CType(strX, Single)
            If Left(strX, 1) = "[" And Right(strX, 1) = "]" Then Dnext = lookV(strX) : mD = lookV(strX)

            If strZ <> "" And IsNumeric(strZ) Then Lnext = CType(strZ, Single) : mL = CType(strZ, Single)
            If Left(strZ, 1) = "[" And Right(strZ, 1) = "]" Then Lnext = lookV(strZ) : mL = lookV(strZ)

            If strU <> "" And IsNumeric(strU) Then Dnext += CType(strU, Single) : mD = Dnext
            If Left(strU, 1) = "[" And Right(strU, 1) = "]" Then Dnext += lookV(strU) : mD = Dnext

            If strW <> "" And IsNumeric(strW) Then Lnext += CType(strW, Single) : mL = Lnext
            If Left(strW, 1) = "[" And Right(strW, 1) = "]" Then Lnext += lookV(strW) : mL = Lnext

            If strR <> "" And IsNumeric(strR) Then mR = CType(strR, Single)
            If Left(strR, 1) = "[" And Right(strR, 1) = "]" Then mR = lookV(strR)
        End If
        ' A block that neither moves nor carries a GOther code ends here, before the modal
        ' dispatch.
        If (Dnow = Dnext) And (Lnow = Lnext) And GOther = "" Then Exit Sub

        If GOther = "" Then
            Select Case mG_1
                Case "00", "01", "02", "03" ' G00
                    ' When G01 has a C or R word, the move goes to G01_c or G01_r instead of a
                    ' plain move.
                    If mG_1 = "01" And strC <> "" Then
                        G01_c(CSng(strC)) ' G01@Z45.2C1.2 (自动倒角)
                        Exit Sub
                    End If

                    If mG_1 = "01" And strR <> "" Then
                        G01_r(CSng(strR)) ' G01@Z45.2R1.2 (自动倒角)
                        Exit Sub
                    End If

                    mvType = CType(mG_1, Short) ' G00,G01
                    If strR <> "" Then Rc = mR
                    Call moveType.main()
                    ' mR is cleared after the move, so an R value never carries over to the next
                    ' block.
                    mR = 0
                Case "32" ' G32 A
                    If strF <> "" Then
                        Fm = CType(strF, Single)
                    End If
                    If strI <> "" Then
                        Fm = CType(25.4 / CType(strI, Single), Single)
                    End If
                    mvType = 4
                    moveType.mS = mS
                    ' Threading needs a spindle speed, so when mS is zero or negative a message is
                    ' shown and no move is made.
                    If mS <= 0 Then MsgBox("车螺纹必须有适当的主轴转速。") : Exit Sub
                    Call moveType.main()
                Case "80" ' G80
                    doG90()
                Case "81" ' G81
                    Call doG94()
                Case "82" ' G82
                    If strF <> "" Then
                        f = CType(strF, Single)
                    End If
                    If strJ <> "" Then
                        f = CType(25.4 / CType(strJ, Single), Single)
                    End If
                    If strI <> "" Then
                        mR = CType(strI, Single)
                    End If
                    doG92(f)
            End Select
        End If

        Select Case GOther
            Case "28" : doG28() : Exit Sub
            Case "50" : readyDoG50 = True : Exit Sub
            Case "51"
                ' The W shift is only stored here and is applied by doG51 once a later block has a
                ' T word.
                If strW <> "" And IsNumeric(strW) Then moveW = strW
                readyDoG51 = True
                Exit Sub
            Case "92"
                ' G92 applies at once, making the current L equal the given Z: with Lnow 100 and
                ' Z50, moveW is 50 and doG51 turns Lnow into 50.
                If strZ <> "" And IsNumeric(strZ) Then moveW = CType(Lnow - CType(strZ, Single), Single)
                doG51()
        End Select
        ' A fresh cycle object runs each time, and G7X is reset so the cycle does not run again on
        ' the next block.
        Select Case G7X
            Case 71
                Dim cls71 As New ClsG71_Hnc
                cls71.main()
                G7X = 0
                cls71 = Nothing
            Case 72
                Dim cls72 As New ClsG72_Hnc
                cls72.main()
                G7X = 0
                cls72 = Nothing
            Case 76
                Dim cls76 As New ClsG76_Hnc
                cls76.main()
                G7X = 0
                cls76 = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' The first and last characters are removed, so "[A+1]" becomes "A+1". The rest is evaluated
    ''' by myCal_2010 and its result returned as Single.
    ''' </summary>
    Private Function lookV(ByVal strTmp As String) As Single
        Dim Value As myCal_2010
        Dim str1 As String

        str1 = Strings.Mid(strTmp, 2, strTmp.Length - 2)
        Value = New myCal_2010

        Value.strFamular = str1
        Value.calMain()
        Return CType(Value.result, Single)
    End Function

    ''' <summary>
    ''' Motion codes are written to mG_1, feed mode to mG_98, and one-block codes to GOther. Short
    ''' forms such as "1" are stored as "01".
    ''' </summary>
    Public Overrides Sub findG(ByVal Gcode As String)
        Select Case Gcode
            Case "00", "0"
                mG_1 = "00"
            Case "01", "1"
                mG_1 = "01"
            Case "02", "2"
                mG_1 = "02"
            Case "03", "3"
                mG_1 = "03"
            Case "32" ' G32 A
                mG_1 = Gcode
            Case "80" ' G80
                mG_1 = Gcode
            Case "81" ' G81
                mG_1 = Gcode
            Case "82" ' G82
                mG_1 = Gcode
            Case "94"
                mG_98 = "98"
            Case "95"
                mG_98 = "99"
            Case "71", "72", "73", "75", "76"
                G7X = CType(Gcode, Short)
                GOther = Gcode
            Case "70"
                isG70 = True
                GOther = Gcode
            Case "65"
                If ncType <> 4 Then
                    isG65 = True
                Else
                    isG65_Oi = True
                End If
            ' Under Option Strict Off, these integer cases compare against Gcode as numbers.
            Case 28, 30
                GOther = "28"
            Case 50, 51, 92
                GOther = Gcode
        End Select
        If mG_1 <> "90" And mG_1 <> "92" And mG_1 <> "94" Then mR = 0
    End Sub

    ''' <summary>
    ''' Each axis moves at rapid to the given point first, then on to the reference position. An
    ''' axis that is not named keeps its current value.
    ''' </summary>
    Protected Sub doG28()
        Dim Sx, Sz, Su, Sw As String

        Sx = ""
        Sz = ""
        Su = ""
        Sw = ""
        Dim sI As Short
        ' Words are scanned in order, so if a letter appears twice the last one wins.
        For sI = 0 To UBound(LineAr)
            If Left(LineAr(sI), 1) = "X" Then Sx = LineAr(sI).Substring(1)
            If Left(LineAr(sI), 1) = "Z" Then Sz = LineAr(sI).Substring(1)
            If Left(LineAr(sI), 1) = "U" Then Su = LineAr(sI).Substring(1)
            If Left(LineAr(sI), 1) = "W" Then Sw = LineAr(sI).Substring(1)
        Next

        mvType = 0

        'G28 X, G28 Z
        If Sx <> "" And Sz <> "" Then
            Lnext = CType(Sz, Double)
            Dnext = CType(Sx, Double)
            moveType.main()
            ' Esp stops the sequence between the two moves. GOther then stays set, because it is
            ' only cleared at the end.
            If Esp Then Exit Sub
            Dnext = frmMain.Dref
            Lnext = frmMain.Lref
            moveType.main()
        End If

        If Sz = "" And Sx <> "" Then
            Lnext = Lnow
            Dnext = CType(Sx, Double)
            moveType.main()
            If Esp Then Exit Sub
            Dnext = frmMain.Dref
            Lnext = Lnow
            moveType.main()
        End If

        If Sx = "" And Sz <> "" Then
            Dnext = Dnow
            Lnext = CType(Sz, Double)
            moveType.main()
            If Esp Then Exit Sub
            Lnext = frmMain.Lref
            Dnext = Dnow
            moveType.main()
        End If

        ' U and W are relative to the current position, so U2 from Dnow 40 goes to 42 before going
        ' to Dref.
        If Su <> "" And Sw <> "" Then
            Lnext = CType(Sw, Double) + Lnow
            Dnext = CType(Su, Double) + Dnow
            moveType.main()
            If Esp Then Exit Sub
            Dnext = frmMain.Dref
            Lnext = frmMain.Lref
            moveType.main()
        End If

        If Sw = "" And Su <> "" Then
            Lnext = Lnow
            Dnext = CType(Su, Double) + Dnow
            moveType.main()
            If Esp Then Exit Sub
            Dnext = frmMain.Dref
            Lnext = Lnow
            moveType.main()
        End If

        If Su = "" And Sw <> "" Then
            Dnext = Dnow
            Lnext = CType(Sw, Double) + Lnow
            moveType.main()
            If Esp Then Exit Sub
            Lnext = frmMain.Lref
            Dnext = Dnow
            moveType.main()
        End If

        If Esp Then Exit Sub
        GOther = ""

    End Sub

    ''' <summary>
    ''' Adds moveW to offL and subtracts it from the shown and internal L values, so the tool keeps
    ''' its physical place. With moveW 5, Lnow 100 becomes 95.
    ''' </summary>
    Protected Sub doG51()
        If moveW <> 0 Then
            frmMain.offL += moveW
            frmMain.txtLnow.Text = CType(frmMain.txtLnow.Text, Double) - moveW
            Lnow -= moveW
            Lnext -= moveW
        End If
        GOther = ""
        readyDoG51 = False
        moveW = 0
    End Sub

    ''' <summary>
    ''' Puts offL back to offL_0 and adjusts L by the difference: with offL_0 0 and offL 5, w is -5
    ''' and Lnow goes up by 5.
    ''' </summary>
    Private Sub doG50()
        Dim w As Double
        w = frmMain.offL_0 - frmMain.offL
        frmMain.txtLnow.Text = CType(frmMain.txtLnow.Text, Double) - w
        frmMain.offL = frmMain.offL_0
        Lnow -= w
        Lnext -= w
        readyDoG50 = False
        moveW = 0
    End Sub

    Friend Overrides Sub setData()
        keyWords = "IF WHILE ENDIF ENDW ELSE"
    End Sub

    Sub DoM98(ByVal tmpStr)
        Dim str1() As String
        Dim i, j As Short

        If strP <> "" Then
            Dim strN As String = "%" & strP
            oldRunnumber = frmMain.frmPrg1.runNumber
            ' runNumber is set to one line before the "%"+P label found by findN.
            newRunnumber = CType(findN(strN, False) - 1, Short)
            frmMain.frmPrg1.runNumber = newRunnumber
        End If

        ' L sets the repeat count and starts the pass counter again.
        If strL <> "" And IsNumeric(strL) Then
            tm = CType(strL, Short)
            donetm = 0
        End If


        ' Each M99 counts one pass. With L3, the first two M99s jump back to the subprogram start
        ' and the third returns to the caller. Without L, tm keeps its earlier value.
        If strM = "99" Then
            donetm += 1
            If donetm < tm Then
                frmMain.frmPrg1.runNumber = newRunnumber
            Else
                frmMain.frmPrg1.runNumber = oldRunnumber
            End If
        End If

        ' Each word that begins with a letter A–Z stores its value in hzV, indexed by letter, so
        ' X12 puts 12 into hzV(23). The text after the letter must convert to Single.
        str1 = Split(tmpStr, " ")
        For i = 0 To UBound(str1)
            Dim str3 As String = str1(i).Substring(1)
            If Asc(str1(i)(0)) >= 65 And Asc(str1(i)(0)) <= 90 Then
                j = CType(Asc(str1(i)(0)) - 65, Short)
                hzV(j) = CType(str3, Single)
            End If
            hzV(32) = Lnow
            hzV(30) = Dnow / 2
        Next i
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The line is stored and passed to the inherited doCmdLine.
    ''' </summary>
    Public Sub New(ByVal _cmdLine As String)
        cmdLine = _cmdLine
        doCmdLine()
    End Sub


End Class
