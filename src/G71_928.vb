''' <summary>
''' These classes set up GSK928-style roughing cycles. Each main reads the cycle's own block, finds
''' the block range that holds the contour and fills G71Data_1 with a start entry at index 0, then
''' one entry per contour block, then calls runG71. The ClsG71 variants start the contour at the X
''' word with the current Z (L0); the ClsG72 variants start at the Z word with the current X (D0).
''' The plain classes take L blocks directly after the cycle line and swap arc codes 02/03; the TEa
''' classes take the range between the lines labelled by P and Q. While the blocks are parsed,
''' line_Gsk928New.G7X is held at 0 and then restored.
''' </summary>
Public Class ClsG71_928

    '928TDb G71 version， GSKnc gsk928_v4

    Inherits ClsG71

    Public Overrides Sub main()

        '>>消除空格 分离每一行G命令的字符
        Dim Chr() As String = Split(frmMain.frmPrg1.prgLns(frmMain.frmPrg1.runNumber), " ")

        ' The current position is captured before any motion; it is used as the start-entry
        ' coordinate the cycle word does not supply.
        D0 = moveType.Dnow
        L0 = moveType.Lnow

        Dim X1 As Single
        Dim L1 As Short

        '>>第一行（扫描行）
        'U1, R1为一对
        For i As Short = 0 To UBound(Chr)
            Dim cmdLine As String = Chr(i).Substring(1) 'i = frmMain.frmPrg1.runNumber 是G71行
            Select Case Chr(i).Chars(0)
                Case "I"
                    U1 = CSng(cmdLine) / 2 'uWORD 在程序中 小于 0.001直接应用，达到Grinding 的效果？
                    ' 测试小于3的没有问题（确实到位），而+-2.685 = 2.jpg 大于3是要考虑后面增加一次加工deltaLX近3
                Case "X" : X1 = cmdLine 'under ZZX, at posX0 + X1 * 2
                Case "K" : R1 = cmdLine '恒定加工余量
                Case "L" : L1 = CInt(cmdLine)
                Case "F"
            End Select
        Next

        Dim Lines As New lineAll

        ' With runNumber 10 and L5, startN = 11 and endN = 15; the array then has bound 5, giving
        ' index 0 for the start entry and 1 to 5 for the blocks.
        startN = frmMain.frmPrg1.runNumber + 1 '>>先确定一区段，再逐一求G00行的X,Z值
        endN = startN + L1 - 1

        ReDim G71Data_1(endN - startN + 1)

        Dim tmpPrg() As String = frmMain.frmPrg1.prgLns
        G71Data_1(0).Gcd = "00"
        G71Data_1(0).Dn = X1
        ' The shared lineAll.mD is preset before the first doCmdLine_71 call, whose results are
        ' read back from these same shared fields.
        lineAll.mD = X1
        G71Data_1(0).Ln = L0

        ' G7X is saved as text, forced to 0 while the blocks are parsed, and converted back with
        ' CShort once the loop is done.
        Dim s7x As String = line_Gsk928New.G7X
        line_Gsk928New.G7X = 0 'Incremental

        For s As Short = startN To endN

            Lines.cmdLine = tmpPrg(s)
            Lines.doCmdLine_71()

            G71Data_1(s - startN + 1).Gcd = lineAll.mG_1
            ' Both tests read lineAll.mG_1, not the stored code, so an 02 turned into 03 is not
            ' swapped back by the next line; other codes pass through unchanged.
            If lineAll.mG_1 = "02" Then G71Data_1(s - startN + 1).Gcd = "03"
            If lineAll.mG_1 = "03" Then G71Data_1(s - startN + 1).Gcd = "02"

            G71Data_1(s - startN + 1).Dn = lineAll.mD
            G71Data_1(s - startN + 1).Ln = lineAll.mL
            G71Data_1(s - startN + 1).Rn = lineAll.mR

        Next

        line_Gsk928New.G7X = CShort(s7x)

        ' This format takes no finishing allowance block, so both allowances are zeroed before
        ' runG71.
        U2 = 0 'x初始为0
        W2 = 0 '
        runG71()
        ' After a reset the restored G7X value is discarded and cleared to 0.
        If reset Then line_Gsk928New.G7X = 0

    End Sub

End Class

Public Class ClsG72_928
    Inherits ClsG72

    ''' <summary>
    ''' Shared fields keep their last values across instances and calls.
    ''' </summary>
    Public Shared Zmin As Single
    Public Shared Ln As Short

    Public Overrides Sub main()

        '>>消除空格 分离每一行G命令的字符
        Dim Chr() As String = Split(frmMain.frmPrg1.prgLns(frmMain.frmPrg1.runNumber), " ")

        D0 = moveType.Dnow
        L0 = moveType.Lnow

        '>>第一行（扫描行）
        'U1, R1为一对
        For i As Short = 0 To UBound(Chr)
            Dim cmdLine As String = Chr(i).Substring(1)
            Select Case Chr(i).Chars(0)
                Case "I"
                    W1 = CSng(cmdLine)
                Case "Z" : Zmin = cmdLine 'under ZZX, at posX0 + X1 * 2
                    'W0, W1 是Z方向上的进刀距离和每次的退刀量
                Case "K"
                    R1 = cmdLine
                Case "L" : Ln = CInt(cmdLine)
                Case "F" : moveType.Fm = CSng(cmdLine)
            End Select
        Next

        Dim Lines As New lineAll

        '*** 928增加 x %g71 quit at z0 ***
        startN = frmMain.frmPrg1.runNumber + 1 '>>先确定一区段，再逐一求G00行的X,Z值
        endN = startN + Ln - 1

        ReDim G71Data_1(endN - startN + 1)

        Dim tmpPrg() As String = frmMain.frmPrg1.prgLns
        G71Data_1(0).Gcd = "00"
        ' The start entry uses the Z word with the current X (D0), the mirror of ClsG71_928.
        G71Data_1(0).Ln = Zmin
        lineAll.mL = Zmin
        G71Data_1(0).Dn = D0

        Dim s7x As String = line_Gsk928New.G7X
        line_Gsk928New.G7X = 0

        For s As Short = startN To endN

            Lines.cmdLine = tmpPrg(s)
            Lines.doCmdLine_71()

            G71Data_1(s - startN + 1).Gcd = lineAll.mG_1
            If lineAll.mG_1 = "02" Then G71Data_1(s - startN + 1).Gcd = "03"
            If lineAll.mG_1 = "03" Then G71Data_1(s - startN + 1).Gcd = "02"

            G71Data_1(s - startN + 1).Dn = lineAll.mD
            G71Data_1(s - startN + 1).Ln = lineAll.mL
            G71Data_1(s - startN + 1).Rn = lineAll.mR
        Next

        line_Gsk928New.G7X = CShort(s7x)

        U2 = 0 'x初始为0
        W2 = 0
        runG71()
        If reset Then line_Gsk928New.G7X = 0

    End Sub

End Class

Public Class ClsG71_928TEa

    '928TDb G71 version， GSKnc gsk928_v4

    Inherits ClsG71

    Public Overrides Sub main()

        '>>消除空格 分离每一行G命令的字符
        Dim Chr() As String = Split(frmMain.frmPrg1.prgLns(frmMain.frmPrg1.runNumber), " ")

        D0 = moveType.Dnow
        L0 = moveType.Lnow

        Dim X1 As Single

        '>>第一行（扫描行）
        'U1, R1为一对
        For i As Short = 0 To UBound(Chr)
            Dim cmdLine As String = Chr(i).Substring(1)
            Select Case Chr(i).Chars(0)
                Case "I"
                    U1 = CSng(cmdLine) / 2 'uWORD 在程序中 小于 0.001直接应用，达到Grinding 的效果？
                    ' 测试小于3的没有问题（确实到位），而+-2.685 = 2.jpg 大于3是要考虑后面增加一次加工deltaLX近3
                Case "X" : X1 = cmdLine 'under ZZX, at posX0 + X1 * 2
                Case "K" : R1 = cmdLine
                ' P and Q are turned into labels such as N10 and N20, which findN looks up as each
                ' line's first word.
                Case "P" : Pn = "N" + cmdLine 'Pn
                Case "Q" : Qn = "N" + cmdLine '
                Case "F"
            End Select
        Next

        Dim Lines As New lineAll

        ' The range runs from the P line to the Q line inclusive, so the array holds endN - startN
        ' + 2 entries, counting the start entry.
        startN = findN(Pn) '>>先确定一区段(从N代码标记到N代码), 再逐一求G00行的X,Z值
        endN = findN(Qn)

        ReDim G71Data_1(endN - startN + 1)

        Dim tmpPrg() As String = frmMain.frmPrg1.prgLns
        G71Data_1(0).Gcd = "00"
        G71Data_1(0).Dn = X1
        lineAll.mD = X1 '避免D0位置在直径小时变大，使轮廓线条不能正常重叠
        G71Data_1(0).Ln = L0

        Dim s7x As String = line_Gsk928New.G7X
        line_Gsk928New.G7X = 0 'Incremental

        For s As Short = startN To endN

            Lines.cmdLine = tmpPrg(s)
            Lines.doCmdLine_71()

            ' Arc codes are stored as parsed here, with no 02/03 swap.
            G71Data_1(s - startN + 1).Gcd = lineAll.mG_1

            G71Data_1(s - startN + 1).Dn = lineAll.mD
            G71Data_1(s - startN + 1).Ln = lineAll.mL
            G71Data_1(s - startN + 1).Rn = lineAll.mR

        Next

        line_Gsk928New.G7X = CShort(s7x)

        U2 = 0
        W2 = 0
        runG71()
        If reset Then line_Gsk928New.G7X = 0

    End Sub

End Class

Public Class ClsG72_928TEa
    Inherits ClsG72

    Public Shared Zmin As Single

    Public Overrides Sub main()

        '>>消除空格 分离每一行G命令的字符
        Dim Chr() As String = Split(frmMain.frmPrg1.prgLns(frmMain.frmPrg1.runNumber), " ")

        D0 = moveType.Dnow
        L0 = moveType.Lnow

        '>>第一行（扫描行）
        'U1, R1为一对
        For i As Short = 0 To UBound(Chr)
            Dim cmdLine As String = Chr(i).Substring(1)
            Select Case Chr(i).Chars(0)
                Case "I"
                    W1 = CSng(cmdLine)
                Case "Z" : Zmin = cmdLine 'under ZZX, at posX0 + X1 * 2
                    'W0, W1 是Z方向上的进刀距离和每次的退刀量
                Case "K"
                    R1 = cmdLine
                Case "P" : Pn = "N" + cmdLine 'Pn
                Case "Q" : Qn = "N" + cmdLine '
                Case "F" : moveType.Fm = CSng(cmdLine)
            End Select
        Next

        Dim Lines As New lineAll

        startN = findN(Pn) '>>先确定一区段, 再逐一求G00行的X,Z值
        endN = findN(Qn)

        ReDim G71Data_1(endN - startN + 1)

        Dim tmpPrg() As String = frmMain.frmPrg1.prgLns
        G71Data_1(0).Gcd = "00"
        ' The start entry takes Zmin as its Z and the current X.
        G71Data_1(0).Ln = Zmin
        lineAll.mL = Zmin '20081004避免Zmin > L0, 保证z方向轮廓线条重叠
        G71Data_1(0).Dn = D0

        Dim s7x As String = line_Gsk928New.G7X
        line_Gsk928New.G7X = 0 'Incremental

        For s As Short = startN To endN

            Lines.cmdLine = tmpPrg(s)
            Lines.doCmdLine_71()

            G71Data_1(s - startN + 1).Gcd = lineAll.mG_1

            G71Data_1(s - startN + 1).Dn = lineAll.mD
            G71Data_1(s - startN + 1).Ln = lineAll.mL
            G71Data_1(s - startN + 1).Rn = lineAll.mR

        Next

        line_Gsk928New.G7X = CShort(s7x)

        U2 = 0
        W2 = 0
        runG71()
        If reset Then line_Gsk928New.G7X = 0

    End Sub

End Class
