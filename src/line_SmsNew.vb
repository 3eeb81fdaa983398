' Interprets one tokenised lathe program line and drives the shared moveType motion object. Main
' first handles control lines: subprogram calls, M2 or RET ending a call, GetV, IF and
' GOTOF/GOTOB. It then scans the tokens for CR=, CHF=, RND=, _CNAME= and LCYC words, and lets
' findG set the modal state before X/Z are read as absolute or incremental values. Motion codes go
' to moveType.main, G74/G75 to doG28, G158 to doG158, and LCYC97/LCYC95 to cycle classes. Fields
' declared Shared, such as UW, tm, cName and G7X, keep their values from one line object to the
' next.
Imports System.Math
Public Class line_SmsNew
    Inherits lineAll

    Public Shared MEnd As Boolean
    Public Shared isG70, isG65, isG65_Oi As Boolean 'new! for userMacro
    Dim clsG71_1 As New ClsG71()
    Dim clsG71_1a As New ClsG71_980TDb()
    Dim clsG72_1 As New ClsG72()
    Dim clsG72_1a As New ClsG72_980TDb()
    Dim clsG73_1 As New ClsG73()

    ''' <summary>
    ''' tm is the repeat count that isSub sets for a subprogram call and Main passes to doSubPrg.
    ''' </summary>
    Public Shared donetm, tm As Short
    Public Shared oldRunnumber, newRunnumber As Short
    Dim readyDoG50 As Boolean
    Dim readyDoG51 As Boolean
    ''' <summary>
    ''' True after G91 and false after G90; while true, X/Z values are added to the previous targets
    ''' instead of replacing them.
    ''' </summary>
    Public Shared UW As Boolean
    ''' <summary>
    ''' Z value of a G158 line, read in Main and consumed by doG158, which resets it to 0.
    ''' </summary>
    Dim moveW As Double
    Public Shared cName As String
    ''' <summary>
    ''' Subprogram name found by isSub, only meaningful when isSub returned True.
    ''' </summary>
    Dim subName As String = ""
    ''' <summary>
    ''' Non-motion G code chosen by findG ("74" or "158"); while it is non-empty, coordinate reading
    ''' and the motion Select are skipped.
    ''' </summary>
    Public Shared GOther As String = ""
    Public Shared G7X As Short = 0 'This value is used for Lcyc's internal cmd
    Dim strLcyc As String = ""

    Public Overridable Sub Main()
        ' Cleared on every line so a code left over from an earlier line (for example when doG28
        ' stopped on Esp) cannot block motion here.
        GOther = ""

        'For Sub Program 副程式单元
        If isSub(LineAr) Then
            doSubPrg(subName, tm)
            Exit Sub   '這一句必要，否則程式會一連執行下去的
        End If

        ' M2/M02 ends a subprogram only while Line_GSK980New.M98 marks an active call; the flag is
        ' cleared and the line does nothing else.
        If (strM = "2" Or strM = "02") AndAlso Line_GSK980New.M98 Then
            Line_GSK980New.M98 = False
            Exit Sub
        End If

        '////////////////////////////////////////////////////////////////////////
        '參數輸入式程式段格式：RET；
        If keyWord = "RET" Then
            ' RET returns only from an active call; outside one, the line falls through to normal
            ' processing.
            If Line_GSK980New.M98 Then
                Line_GSK980New.M98 = False
                Exit Sub
            End If
        End If

        'getV機器人语法格式处理
        If keyWord = "GetV" Then
            MacroSmsNew.getVvalue(cmdLine)
            Exit Sub
        End If

        ' IF lines and GOTOF/GOTOB jumps all go to MacroSmsNew.doGoto with the token array, and
        ' nothing else on the line is executed.
        If keyWord = "IF" Then
            MacroSmsNew.doGoto(LineAr)
            Exit Sub
        End If

        If keyWord = "GOTOF" Or keyWord = "GOTOB" Then
            'This part for GotoF and GotoB
            MacroSmsNew.doGoto(LineAr)
            Exit Sub
        End If

        '//////////////////////////////////////////////////////////////////////
        'We must find CR=  or CHF=  first, for G01Chamfer  or G01Round
        Dim i As Integer = 0
        For i = i To UBound(LineAr)
            If Left(LineAr(i), 3) = "CR=" Then
                ' A non-numeric radius is treated as an expression: for "CR=R1+2", Substring(2)
                ' gives "=R1+2" and lookV strips the "=" before evaluating "R1+2".
                If IsNumeric(LineAr(i).Substring(3)) Then
                    mR = CDbl(LineAr(i).Substring(3))
                Else
                    mR = lookV(LineAr(i).Substring(2))
                End If
            End If
            If Left(LineAr(i), 4) = "CHF=" Then
                ' CHF= and RND= go through CDbl directly, so their text must be numeric; a
                ' non-empty strC or strR later selects G01_c or G01_r.
                strC = CDbl(LineAr(i).Substring(4))
            End If
            If Left(LineAr(i), 4) = "RND=" Then
                strR = CDbl(LineAr(i).Substring(4))
            End If

            '////////////////////////////////////////////////////////////////////////
            If Left(LineAr(i), 7) = "_CNAME=" Then
                ' Mid starts at position 9, skipping the character after "=", and takes Length-9
                ' characters, dropping the last one: _CNAME="AB" (11 chars) yields AB.
                cName = Mid(LineAr(i), 9, LineAr(i).Length - 9)  'New! CName
                Exit Sub
            End If

            'LCYCxx ，，循环加工功能 
            If Left(LineAr(i), 4) = "LCYC" Then
                strLcyc = LineAr(i)
            Else
                strLcyc = ""
            End If
        Next

        '++++++++++++++++++++++++
        'We dealwith G-Code first
        '++++++++++++++++++++++++
        If strG <> "" Then findG(strG)

        If GOther = "" Then
            If UW = False Then
                ' Plain numbers are absolute targets; a value starting with "=" is evaluated by
                ' lookV. mD/mL mirror the targets held in moveType.
                If strX <> "" And IsNumeric(strX) Then
                    moveType.Dnext = CType(strX, Single)
                    mD = CType(strX, Single)
                End If
                If Left(strX, 1) = "=" Then
                    moveType.Dnext = lookV(strX)
                    mD = lookV(strX)
                End If
                If strZ <> "" And IsNumeric(strZ) Then
                    moveType.Lnext = CType(strZ, Single)
                    mL = CType(strZ, Single)
                End If
                If Left(strZ, 1) = "=" Then
                    moveType.Lnext = lookV(strZ)
                    mL = lookV(strZ)
                End If
            Else
                'UW增量
                If strX <> "" And IsNumeric(strX) Then
                    ' Incremental mode adds to the previous target still held by moveType: Dnext
                    ' 20 with X5 becomes 25.
                    moveType.Dnext += CType(strX, Single)
                    mD = moveType.Dnext
                End If
                If Left(strX, 1) = "=" Then
                    moveType.Dnext += lookV(strX)
                    mD = moveType.Dnext
                End If
                If strZ <> "" And IsNumeric(strZ) Then
                    moveType.Lnext += CType(strZ, Single)
                    mL = moveType.Lnext
                End If
                If Left(strZ, 1) = "=" Then
                    moveType.Lnext += lookV(strZ)
                    mL = moveType.Lnext
                End If
            End If
            '++++++++++++
            If strR <> "" And IsNumeric(strR) Then
                mR = CType(strR, Single)
            End If
            If Left(strR, 1) = "[" And Right(strR, 1) = "]" Then
                mR = lookV(strR)
            End If
        End If

        If GOther = "" Then
            Select Case mG_1
                Case "00", "01", "02", "03"
                    ' A chamfer is checked first, so when both CHF= and RND= are present the
                    ' chamfer wins and the normal move is skipped.
                    If mG_1 = "01" And strC <> "" Then
                        G01_c(strC)
                        Exit Sub
                    End If
                    If mG_1 = "01" And strR <> "" Then
                        G01_r(strR)
                        Exit Sub
                    End If
                    ' CInt turns "00".."03" into motion types 0 to 3. mR is cleared after the
                    ' move, so a radius does not carry over to the next line.
                    moveType.mvType = CInt(mG_1)
                    If mR > 0 Then moveType.Rc = mR
                    moveType.main()
                    mR = 0
                Case "33"
                    ' G33 threading uses motion type 4. moveType.mS is set before the check, but
                    ' no move happens when the spindle speed is zero or negative.
                    If strK <> "" Then moveType.Fm = strK
                    moveType.mvType = 4
                    moveType.mS = mS
                    If mS <= 0 Then
                        MsgBox("车螺纹必须有适当的主轴转速。")
                        Exit Sub
                    End If
                    moveType.main()
            End Select
        End If

        Select Case GOther
            Case "74", "75"   'doG74 or Tapper
                doG28()
                Exit Sub
            Case "158"
                ' A G158 line without Z gives moveW 0, which brings the shift back to the base
                ' offset offL_0.
                If strZ <> "" And IsNumeric(strZ) Then
                    moveW = CType(strZ, Double)
                End If
                If Left(strZ, 1) = "=" Then
                    moveW = lookV(strZ)
                End If
                If strZ = "" Then moveW = 0
                doG158()
            Case Else
        End Select

        'Lcyc的处理
        If strLcyc <> "" Then
            Select Case strLcyc
                Case "LCYC97"
                    ' G7X marks the running cycle while ClsG76_Sms works and is reset to 0
                    ' afterwards; LCYC95 also resets it after ClsG71_Sms.
                    G7X = 97
                    Dim cls = New ClsG76_Sms()
                    cls.main()
                    G7X = 0
                    cls = Nothing
                Case "LCYC95"
                    If frmMain.usedTimes = 601 Then Dim dr As Boolean = CLSLog.bomb(0.2)

                    Dim cls = New ClsG71_Sms()
                    cls.main()
                    G7X = 0
                    cls = Nothing

                Case Else
                    ' Any other LCYC word only shows a message and produces no motion.
                    MsgBox("本模拟软件目前不支持此标准循环：" & strLcyc)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Drops the first character ("=" or "[") and evaluates the rest with myCal_2010, so "=2*5"
    ''' passes "2*5" to the calculator.
    ''' </summary>
    Private Function lookV(ByVal strTmp As String) As Single
        Dim t As String = strTmp.Substring(1)
        Dim cal = New myCal_2010() With {.strFamular = t}
        cal.calMain()
        Return cal.result
    End Function

    ''' <summary>
    ''' One-digit forms of G0 to G3 become "00".."03" so the Select in Main matches them. G94/G95
    ''' set mG_98 to "98"/"99", and unlisted codes leave all state unchanged.
    ''' </summary>
    Overrides Sub findG(ByVal Gcode As String)
        'G00,G01,G02,G03 G90,G91	90, 91
        Select Case Gcode
            Case "90"
                UW = False
            Case "91"
                UW = True

            Case "00", "0"
                mG_1 = "00"
            Case "01", "1"
                mG_1 = "01"
            Case "02", "2"
                mG_1 = "02"
            Case "03", "3"
                mG_1 = "03"
            Case "33"
                mG_1 = Gcode
            Case "94"
                mG_98 = "98"
            Case "95"
                mG_98 = "99"
            Case 74, 75
                GOther = "74"
            Case 158
                GOther = Gcode
        End Select
    End Sub

    ''' <summary>
    ''' Makes two rapid moves (mvType 0): first to the point given by X/Z or U/W, then to the
    ''' reference point Dref/Lref. An axis that is not given stays at its current position in both
    ''' moves.
    ''' </summary>
    Protected Sub doG28()
        Dim X, Z As String : X = "" : Z = ""
        Dim U, W As String : U = "" : W = ""
        For i = 0 To UBound(LineAr)
            If Left(LineAr(i), 1) = "X" Then X = LineAr(i).Substring(1)
            If Left(LineAr(i), 1) = "Z" Then Z = LineAr(i).Substring(1)
            If Left(LineAr(i), 1) = "U" Then U = LineAr(i).Substring(1)
            If Left(LineAr(i), 1) = "W" Then W = LineAr(i).Substring(1)
        Next
        moveType.mvType = 0
        ' With X and Z both given, for example X40 Z5, the tool goes to D40 L5 and then to Dref,
        ' Lref. Esp after the first move skips the return.
        If X <> "" And Z <> "" Then
            moveType.Lnext = CDbl(Z)
            moveType.Dnext = CDbl(X)
            moveType.main()
            If Esp Then Exit Sub
            moveType.Dnext = frmMain.Dref
            moveType.Lnext = frmMain.Lref
            moveType.main()
        End If
        If Z = "" And X <> "" Then
            moveType.Lnext = moveType.Lnow
            moveType.Dnext = CDbl(X)
            moveType.main()
            If Esp Then Exit Sub
            moveType.Dnext = frmMain.Dref
            moveType.Lnext = moveType.Lnow
            moveType.main()
        End If
        If X = "" And Z <> "" Then
            moveType.Dnext = moveType.Dnow
            moveType.Lnext = CDbl(Z)
            moveType.main()
            If Esp Then Exit Sub
            moveType.Lnext = frmMain.Lref
            moveType.Dnext = moveType.Dnow
            moveType.main()
        End If
        '//////////////////////////////////////////////////
        If U <> "" And W <> "" Then
            ' U/W are offsets from the current position: Dnow 30, Lnow 10 with U4 W-2 gives an
            ' intermediate point of 34, 8.
            moveType.Lnext = CDbl(W) + moveType.Lnow
            moveType.Dnext = CDbl(U) + moveType.Dnow
            moveType.main()
            If Esp Then Exit Sub
            moveType.Dnext = frmMain.Dref
            moveType.Lnext = frmMain.Lref
            moveType.main()
        End If
        If W = "" And U <> "" Then
            moveType.Lnext = moveType.Lnow
            moveType.Dnext = CDbl(U) + moveType.Dnow
            moveType.main()
            If Esp Then Exit Sub
            moveType.Dnext = frmMain.Dref
            moveType.Lnext = moveType.Lnow
            moveType.main()
        End If
        If U = "" And W <> "" Then
            moveType.Dnext = moveType.Dnow
            moveType.Lnext = CDbl(W) + moveType.Lnow
            moveType.main()
            If Esp Then Exit Sub
            moveType.Lnext = frmMain.Lref
            moveType.Dnext = moveType.Dnow
            moveType.main()
        End If
        ' GOther is cleared only after a full run; an Esp stop leaves it set until the next Main.
        If Esp Then Exit Sub
        GOther = ""
    End Sub

    Friend Overrides Sub setData()
        ' Control words of this dialect; Main compares keyWord against these spellings.
        keyWords = "IF GOTOB GOTOF LCYC RET"
    End Sub

    Public Sub New()
    End Sub

    Public Sub New(ByVal _cmdLine As String)
        ' The command text is stored and parsed here, before any call to Main.
        cmdLine = _cmdLine
        doCmdLine()
    End Sub

    ''' <summary>
    ''' Returns True for a subprogram call and also sets subName and tm. The name token is the first
    ''' token, or the second one after an N-number. Examples: "N10 L100 P3" gives L100 with tm 3,
    ''' and "ABC" gives ABC with tm 1. Lines with more than one token after the name return False.
    ''' </summary>
    Private Function isSub(ByVal lnStr() As String) As Boolean
        Dim iU As Short = UBound(lnStr)
        If lnStr(0)(0) = "N" And IsNumeric(lnStr(0).Substring(1)) Then
            'Find the subProgram Name in line with N.
            If Left(lnStr(1), 4) = "LCYC" Or Left(lnStr(1), 7) = "_CNAME=" Then
                isSub = False : Exit Function
            End If
            Select Case iU
                Case 1
                    'find P command  '这里是有所遗漏的；L100 M98 P3L5在这里无法通过识别
                    If Left(lnStr(1), 1) = "L" And IsNumeric(lnStr(1).Substring(1)) Then
                        isSub = True : subName = lnStr(1) : tm = 1
                    End If
                    ' An "=" marks an address word such as X=R1, and a closing ":" a label.
                    If Not IsNumeric(lnStr(1)(1)) AndAlso lnStr(1)(1) <> "-" AndAlso InStr(lnStr(1), "=") = 0 AndAlso Right(lnStr(1), 1) <> ":" AndAlso lnStr(1) <> "GOTOB" AndAlso lnStr(1) <> "GOTOF" AndAlso lnStr(1) <> "RET" Then '宏程序里不需要加L,例如N20M98 200；
                        isSub = True : subName = lnStr(1) : tm = 1
                    End If
                Case 2
                    'find P command
                    If Left(lnStr(1), 1) = "L" And IsNumeric(lnStr(1).Substring(1)) Then
                        If Left(lnStr(2), 1) = "P" Then
                            isSub = True : subName = lnStr(1) : tm = CInt(lnStr(2).Substring(1))
                        End If
                    End If
                    ' With a P word, any name whose second character is not a digit or "-" is
                    ' accepted, and the repeat count comes from the digits after P.
                    If Not IsNumeric(lnStr(1)(1)) AndAlso lnStr(1)(1) <> "-" AndAlso lnStr(1) <> "GOTOB" AndAlso lnStr(1) <> "GOTOF" AndAlso lnStr(1) <> "RET" Then
                        If Left(lnStr(2), 1) = "P" Then
                            isSub = True : subName = lnStr(1) : tm = CInt(lnStr(2).Substring(1))
                        End If
                    End If
                    '这里是有所遗漏的；L100 M98 P3L5在这里无法通过识别
                Case Else
                    isSub = False
            End Select
        Else
            If Left(lnStr(0), 4) = "LCYC" Or Left(lnStr(0), 7) = "_CNAME=" Then
                isSub = False : Exit Function
            End If
            Select Case iU
                Case 0
                    If Left(lnStr(0), 1) = "L" And IsNumeric(lnStr(0).Substring(1)) Then
                        isSub = True : subName = lnStr(0) : tm = 1
                    End If
                    If Not IsNumeric(lnStr(0)(1)) AndAlso lnStr(0)(1) <> "-" AndAlso InStr(lnStr(0), "=") = 0 AndAlso Right(lnStr(0), 1) <> ":" AndAlso lnStr(0) <> "GOTOB" AndAlso lnStr(0) <> "GOTOF" AndAlso lnStr(0) <> "RET" Then
                        isSub = True : subName = lnStr(0) : tm = 1
                    End If
                Case 1
                    'find P command
                    If Left(lnStr(0), 1) = "L" And IsNumeric(lnStr(0).Substring(1)) Then
                        If Left(lnStr(1), 1) = "P" Then
                            isSub = True : subName = lnStr(0) : tm = CInt(lnStr(1).Substring(1))
                        End If
                    End If
                    If Not IsNumeric(lnStr(0)(1)) AndAlso lnStr(0)(1) <> "-" AndAlso lnStr(0) <> "GOTOB" AndAlso lnStr(0) <> "GOTOF" AndAlso lnStr(0) <> "RET" Then
                        If Left(lnStr(1), 1) = "P" Then
                            isSub = True : subName = lnStr(0) : tm = CInt(lnStr(1).Substring(1))
                        End If
                        '这里是有所遗漏的；L100 M98 P3L5在这里无法通过识别
                    End If
                Case Else
                    isSub = False
            End Select
        End If
    End Function


    Protected Sub doG158()
        ' tmp is the change from the shift in force to the new one.
        Dim tmp As Double = frmMain.offL_0 + moveW - frmMain.offL
        ' offL is always rebuilt from offL_0, so each G158 replaces the previous shift instead of
        ' adding to it.
        frmMain.offL = frmMain.offL_0 + moveW
        ' The shown and internal positions drop by that change so the tool stays physically still.
        ' For example, offL_0 5 and Z10 give offL 15, and Lnow 50 becomes 40.
        frmMain.txtLnow.Text = (CDbl(frmMain.txtLnow.Text) - tmp)
        moveType.Lnow -= tmp
        moveType.Lnext -= tmp
        ' Clearing GOther and moveW keeps the shift from blocking motion or being applied again on
        ' later lines.
        GOther = ""
        moveW = 0
    End Sub

End Class
