''' <summary>
''' GSK980 interpreter on lineAll, also used for FANUC 0TD, KND and the standard system, and the
''' base of line_FanucNew. Main handles one parsed line: M98/M99, G65, the G word, macro lines,
''' the axis words, the move, G28/G30/G50, the G7x cycles and G70.
''' </summary>
Public Class Line_GSK980New
    Inherits lineAll
    Public Shared G7X As Short
    Public Shared isG70 As Boolean
    Public Shared M98 As Boolean
    Public Shared GOther As String = ""
    Public clsG71_1a As New ClsG71_980TDb
    Public clsG72_1 As New ClsG72
    Public clsG73_1 As New ClsG73

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal _cmdLine As String)
        MyBase.New()
        cmdLine = _cmdLine
        doCmdLine()
    End Sub

    Public Overridable Sub Main()
        G90Per = 2
        GOther = ""
        Select Case strM
            Case "98"
                ' The digits before the last four are the repeat count: P30012 calls O0012 three
                ' times, P12 calls O0012 once.
                Dim callTms As Short = 1
                If strP.Length > 4 Then callTms = CShort(Left(strP, strP.Length - 4))
                doSubPrg("O" & Right("000" & strP, 4), callTms)
            Case "99"
                If Not M98 Then frmMain.frmPrg1.runNumber = -1
        End Select

        If strG = "65" Then
            Dim g65 As New ClsG65
            g65.cmdLine = LineAr
            g65.doCmdLn()
            g65.main()
            If g65.Skip Then
                If M98 Then frmMain.frmPrg_sub.runNumber = g65.gotoIndex - 1 Else frmMain.frmPrg1.runNumber = g65.gotoIndex - 1
            End If
            mR = 0
            Exit Sub
        End If

        If strG <> "" Then findG(strG)

        ' Macro statements move nothing.
        Select Case keyWord
            Case "GetV"
                getVvalue(cmdLine) : Exit Sub
            Case "IF"
                DoIf(cmdLine) : Exit Sub
            Case "WHILE"
                DoWhile(cmdLine) : Exit Sub
        End Select
        For Each wd As String In LineAr
            If Left(wd, 3) = "END" Then DoEndW() : Exit Sub
        Next

        If GOther = "" Then
            If strX <> "" Then Dnext = lookV(strX) : mD = Dnext
            If strZ <> "" Then Lnext = lookV(strZ) : mL = Lnext
            If strU <> "" Then Dnext += lookV(strU) : mD = Dnext
            If strW <> "" Then Lnext += lookV(strW) : mL = Lnext
            If strR <> "" Then mR = lookV(strR)
        End If

        If Dnow = Dnext And Lnow = Lnext And GOther = "" Then Exit Sub

        ' Thread pitch: F in mm, or I in threads per inch.
        Dim pitch As Single
        If strF <> "" Then pitch = CSng(strF)
        If strI <> "" Then pitch = 25.4 / CSng(strI)
        If GOther = "" Then
            Select Case mG_1
                Case "00", "01", "02", "03"
                    mvType = CShort(mG_1)
                    ' R counts only when written on this line, then it is cleared.
                    If strR <> "" Then Rc = mR
                    moveType.main()
                    mR = 0
                Case "32"
                    If pitch > 0 Then Fm = pitch
                    mvType = 4
                    moveType.mS = mS
                    If mS <= 0 Then
                        MsgBox("车螺纹必须有适当的主轴转速。")
                        Exit Sub
                    End If
                    moveType.main()
                Case "90"
                    doG90()
                Case "94"
                    doG94()
                Case "92"
                    doG92(pitch)
            End Select
        End If

        Select Case GOther
            Case "28"
                doG28() : Exit Sub
            Case "50"
                doG50() : Exit Sub
        End Select

        ' G71, G72 and G73 keep G7X for the G70 that follows; their out flags stop a second run.
        Select Case G7X
            Case 71
                If Not isG70 And Not ClsG71_980TDb.outG71 Then clsG71_1a.main()
            Case 72
                If Not isG70 And Not ClsG71.outG72 Then clsG72_1.main()
            Case 73
                If Not isG70 And Not ClsG71.outG71 Then clsG73_1.main()
            Case 75, 76
                If G7X = 75 Then
                    Dim clsG75_1 As New ClsG75
                    clsG75_1.main()
                Else
                    Dim clsG76_1 As New ClsG76
                    clsG76_1.main()
                End If
                G7X = 0
                ' The cycle's second block has been read, so the run goes on after it.
                If M98 Then frmMain.frmPrg_sub.runNumber += 1S Else frmMain.frmPrg1.runNumber += 1S
        End Select

        If isG70 Then
            If G7X = 71 Then clsG71_1a.G70()
            If G7X = 72 Then clsG72_1.G70()
            If G7X = 73 Then clsG73_1.G70()
            G7X = 0
            isG70 = False
        End If
    End Sub

    ''' <summary>
    ''' A number, or a #variable or [expression] worked out by myCal_2010.
    ''' </summary>
    Private Function lookV(ByVal strTmp As String) As Single
        If IsNumeric(strTmp) Then Return CSng(strTmp)
        Dim clsCal As New myCal_2010
        clsCal.strFamular = strTmp
        clsCal.calMain()
        Return CSng(clsCal.result)
    End Function

    Public Overrides Sub findG(ByVal Gcode As String)
        Select Case Gcode
            Case "00", "0", "01", "1", "02", "2", "03", "3"
                mG_1 = Right("0" & Gcode, 2)
            Case "32", "90", "92", "94"
                mG_1 = Gcode
            Case "98", "99"
                mG_98 = Gcode
            Case "70"
                isG70 = True
                GOther = Gcode
            Case "71", "72", "73", "75", "76"
                ' GOther keeps the cycle's U/W/R words from being taken as a move.
                G7X = CShort(Gcode)
                GOther = Gcode
            Case "28", "30"
                GOther = "28"
            Case "50"
                GOther = "50"
        End Select
        ' R survives only while G90, G92 or G94 is modal, so a later G01 never inherits a taper.
        If mG_1 <> "90" And mG_1 <> "92" And mG_1 <> "94" Then mR = 0
    End Sub

    Friend Overrides Sub setData()
        keyWords = "IF WHILE"
    End Sub

    ''' <summary>
    ''' Rapid to the point given by X/Z (or U/W from here), then to the reference point on the
    ''' axes the block names; an emergency stop leaves GOther set.
    ''' </summary>
    Protected Sub doG28()
        Dim toD As Single = Dnow, toL As Single = Lnow
        Dnext = Dnow : Lnext = Lnow
        If strX <> "" Then Dnext = CSng(strX) : toD = frmMain.Dref
        If strU <> "" Then Dnext = Dnow + CSng(strU) : toD = frmMain.Dref
        If strZ <> "" Then Lnext = CSng(strZ) : toL = frmMain.Lref
        If strW <> "" Then Lnext = Lnow + CSng(strW) : toL = frmMain.Lref
        mvType = 0
        moveType.main()
        If Esp Then Exit Sub
        Dnext = toD : Lnext = toL
        moveType.main()
        If Esp Then Exit Sub
        GOther = ""
    End Sub

    ''' <summary>
    ''' G50 Z sets the current Z reading (G50 Z170 at Z200 shifts the work zero by 30), W shifts it
    ''' by W; offL, the reading and the pending target move together.
    ''' </summary>
    Protected Sub doG50()
        Dim editV As Single
        If strZ <> "" Then editV = Lnow - CSng(strZ)
        If strW <> "" Then editV = -CSng(strW)
        frmMain.offL += editV
        frmMain.txtLnow.Text = CSng(frmMain.txtLnow.Text) - editV
        Lnow -= editV
        Lnext -= editV
        GOther = ""
    End Sub
End Class
