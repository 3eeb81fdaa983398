''' <summary>
''' GSK980TDb-style roughing cycles are set up here and the stored contour is replayed. main reads
''' the two cycle blocks from the main program, or from the subprogram when M98 is active. It
''' locates the P to Q contour range with findN and fills G71Data_1 through getG71Data. It then
''' copies the table into a new ClsG71_2010 instance and runs it through RunG71_2010, which
''' ClsG72_980TDb overrides to send W1 and type "72" instead. The shared outG71 and outG72 flags and
''' the table stay set until G70 replays the contour with moveType, or until a reset clears them.
''' </summary>
Public Class ClsG71_980TDb

    Public U1 As Single
    Public W1 As Single
    Public R1 As Single

    Public U2 As Single
    Public W2 As Single

    Public startN As Short, endN As Short
    Protected Pn As String
    Protected Qn As String

    Public D0 As Single, L0 As Single  '>>精车起始
    Protected Inside As Boolean '>>远离方向

    ''' <summary>
    ''' main sets outG71 after a roughing run; G70 clears both flags on completion or on reset.
    ''' </summary>
    Public Shared outG71 As Boolean
    Public Shared outG72 As Boolean

    Public clsG71_2010_1 As ClsG71_2010

    ''' <summary>
    ''' One contour point: the motion code as text and the target values taken from lineAll after a
    ''' block is parsed.
    ''' </summary>
    Structure G71Data
        Dim Gcd As String
        Dim Dn As Single
        Dim Ln As Single
        Dim Rn As Single
    End Structure

    Public G71Data_1() As G71Data

    Public Overridable Sub main()

        clsG71_2010_1 = New ClsG71_2010

        ' Inside a subprogram the cycle's blocks, the contour and the run pointer are the
        ' subprogram's, as findN's are.
        Dim prg As frmPrg = If(Line_GSK980New.M98, frmMain.frmPrg_sub, frmMain.frmPrg1)
        Dim Chr0() As String = Split(prg.prgLns(prg.runNumber), " ")
        ' The second cycle block must be the line directly after the first; runNumber + 1 is read
        ' without a check.
        Dim Chr1() As String = Split(prg.prgLns(prg.runNumber + 1), " ")

        D0 = moveType.Dnow
        L0 = moveType.Lnow

        For i As Short = 0 To UBound(Chr0)
            Dim cmdLine0 As String = Chr0(i).Substring(1)
            Select Case Chr0(i).Chars(0)
                Case "U" : U1 = CSng(cmdLine0)
                     'U1代表在X方向上要切去的位置
                Case "W" : W1 = CSng(cmdLine0)
                    'W1代表在Z方向上要切去的位置
                Case "R" : R1 = CSng(cmdLine0) '恒定加工余量 不可缺
                Case "F" : moveType.Fm0 = CSng(cmdLine0)
            End Select
        Next '>>第一行完（相关参数）

        'UW 为第二行余量
        For ss As Short = 0 To UBound(Chr1)
            Dim cmdLine1 As String = Chr1(ss).Substring(1)
            Select Case Chr1(ss).Chars(0)
                Case "U" : U2 = CSng(cmdLine1)
                Case "W" : W2 = CSng(cmdLine1)
                Case "P" : Pn = "N" + cmdLine1
                Case "Q" : Qn = "N" + cmdLine1

                Case "F" : moveType.Fm0 = CSng(cmdLine1)
            End Select
        Next

        startN = findN(Pn) '>>先确定一区段，再逐一求G00行的X,Z值

        endN = findN(Qn)

        ' Unlike the 928 classes, there is no separate start entry: index 0 is the P line itself,
        ' so the array has endN - startN + 1 entries.
        ReDim G71Data_1(endN - startN)

        Dim tmpPrg() As String = prg.prgLns
        Dim tmpLine() As String = Split(tmpPrg(startN), " ")
        For tt As Short = 0 To UBound(tmpLine)
            ' Any word on the P line that starts with Z or W turns G71Au on in the roughing
            ' instance.
            If Left(tmpLine(tt), 1) = "Z" Or Left(tmpLine(tt), 1) = "W" Then clsG71_2010_1.G71Au = True
        Next

        getG71Data(tmpPrg, startN, endN)

        ReDim clsG71_2010_1.G71Data_1(endN - startN)
        For ii As Short = 0 To UBound(G71Data_1)
            clsG71_2010_1.G71Data_1(ii).Gcd = G71Data_1(ii).Gcd
            clsG71_2010_1.G71Data_1(ii).Dn = G71Data_1(ii).Dn
            clsG71_2010_1.G71Data_1(ii).Ln = G71Data_1(ii).Ln
            clsG71_2010_1.G71Data_1(ii).Rn = G71Data_1(ii).Rn
        Next

        RunG71_2010()

        Dim i_N_Old As Object = prg.runNumber

        ' The run pointer is left on the Q line, so execution resumes after the contour.
        prg.runNumber = endN
        outG71 = True

        If reset Or Esp Then Line_GSK980New.G7X = 0

    End Sub

    Public Sub getG71Data(ByVal tmpPrg() As String, ByVal startN As Short, ByVal endN As Short)
        For s As Short = startN To endN

            Dim tmpLnCrdStr() As String = Split(tmpPrg(s), " ")
            If s = startN Then '*** 获取G71Data_1(0)，也就是起点值G0，再循环后面每一串。
                G71Data_1(s - startN).Dn = moveType.Dnow
                G71Data_1(s - startN).Ln = moveType.Lnow
            Else
                G71Data_1(s - startN).Dn = G71Data_1(s - 1 - startN).Dn
                G71Data_1(s - startN).Ln = G71Data_1(s - 1 - startN).Ln
            End If

            Dim lines As New lineAll
            lines.cmdLine = tmpPrg(s)
            lines.doCmdLine_71()

            ' Each block is parsed by a fresh lineAll, but the results are read from its shared
            ' fields.
            G71Data_1(s - startN).Gcd = lineAll.mG_1
            G71Data_1(s - startN).Dn = lineAll.mD
            G71Data_1(s - startN).Ln = lineAll.mL
            G71Data_1(s - startN).Rn = lineAll.mR

        Next
    End Sub

    ''' <summary>
    ''' The G71 path passes U1 and leaves G71Au as main set it from the P line.
    ''' </summary>
    Public Overridable Sub RunG71_2010()
        clsG71_2010_1.U1 = U1
        clsG71_2010_1.U2 = U2
        clsG71_2010_1.W2 = W2
        clsG71_2010_1.R1 = R1
        clsG71_2010_1.D0 = D0
        clsG71_2010_1.L0 = L0
        clsG71_2010_1.runType = "71"
        clsG71_2010_1.main()

    End Sub

    Public Shared Sub doEsp()
        ' ***** 进行中止检查 *****
        Dim cntDE As Short = 0
        ' DoEvents lets the UI run so that Esp or dataErr can be set; either one clears the G7X
        ' and G70 state on frmPrg1.ln.
        My.Application.DoEvents()
        If dataErr Or Esp Then
            frmMain.frmPrg1.ln.g7x = 0
            frmMain.frmPrg1.ln.isg70 = False
            Exit Sub
        End If
    End Sub

    Sub G70()

        For i As Short = 0 To UBound(G71Data_1) '>>点到点的连续运动 '>>注意有好几个G01同时运行的情况
            ' CShort needs Gcd to be numeric text such as "01".
            moveType.mvType = CShort(G71Data_1(i).Gcd)
            moveType.Dnext = G71Data_1(i).Dn
            moveType.Lnext = G71Data_1(i).Ln
            moveType.Rc = G71Data_1(i).Rn
            moveType.main()
            ' A reset abandons the replay at once and drops the table and both flags, so a later
            ' G70 has nothing to run.
            If reset Then
                G71Data_1 = Nothing
                outG71 = False
                outG72 = False
                Line_GSK980New.isG70 = False
                Exit Sub
            End If
            doEsp()
        Next

        ' After the last point, a rapid move (type 0) returns to the cycle start D0, L0.
        moveType.mvType = 0
        moveType.Dnext = D0
        moveType.Lnext = L0
        moveType.main()

        Line_GSK980New.isG70 = False
        G71Data_1 = Nothing
        outG71 = False
        outG72 = False
    End Sub

    Public Shared Function findN(ByVal NMark As String) As Short
        Dim prg() As String = frmMain.frmPrg1.prgLns
        If Line_GSK980New.M98 Then prg = frmMain.frmPrg_sub.prgLns
        For i As Short = 0 To UBound(prg)
            Dim lnStr() As String = Split(prg(i))
            ' Only the line's first word is compared, and the first exact match wins; if no line
            ' matches, the function returns the default 0.
            If lnStr(0) = NMark Then
                findN = i

                Exit Function
            End If
        Next
    End Function

End Class

Public Class ClsG72_980TDb
    Inherits ClsG71_980TDb

    Public Overrides Sub RunG71_2010()
        clsG71_2010_1.W1 = W1
        clsG71_2010_1.U2 = U2
        clsG71_2010_1.W2 = W2
        clsG71_2010_1.R1 = R1
        clsG71_2010_1.D0 = D0
        clsG71_2010_1.L0 = L0
        clsG71_2010_1.runType = "72"
        ' G72 always forces G71Au off, overriding the P-line check in main.
        clsG71_2010_1.G71Au = False
        clsG71_2010_1.main()
    End Sub

End Class
