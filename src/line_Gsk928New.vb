Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class line_Gsk928New
    Inherits lineAll
    Public Shared MEnd As Boolean
    Public Shared M98 As Boolean
    ''' <summary>
    ''' Holds a G code from the current block that is not a motion mode (cycle numbers, 28 for both
    ''' 28 and 30, 50, 51); while it is non-empty, Main skips the X/Z/U/W target update and the
    ''' modal move dispatch.
    ''' </summary>
    Public Shared GOther As String = ""
    ''' <summary>
    ''' Number of the roughing or grooving cycle requested by findG; Main resets it to 0 after
    ''' running the 71, 72 or 75 cycle.
    ''' </summary>
    Public Shared G7X As Short = 0
    Public Shared isG70 As Boolean
    Public Shared isG65 As Boolean
    Public Shared isG65_Oi As Boolean

    'ClsG71
    Private clsG71_1 As New ClsG71
    Private clsG71_1a As New ClsG71_980TDb

    'ClsG72
    Private clsG72_1 As New ClsG72
    Private clsG72_1a As New ClsG72_980TDb
    ''' <summary>
    ''' Count of M99 returns already taken in the current subprogram call; M9897 compares it with tm
    ''' to decide whether to loop again.
    ''' </summary>
    Public doneTm As Short
    Public tm As Short
    ''' <summary>
    ''' Program position saved at M98 with P, restored when the last M99 pass returns.
    ''' </summary>
    Public oldRunnumber As Short
    Public newRunnumber As Short
    ''' <summary>
    ''' Thread lead for G92, kept between blocks so a later G92 block without P or E reuses the
    ''' previous value.
    ''' </summary>
    Public fp As Single

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal _cmdLine As String)
        MyBase.New()
        ' The constructor stores the block text in the inherited cmdLine and runs doCmdLine on it,
        ' so the object is ready for Main as soon as it is built.
        cmdLine = _cmdLine
        doCmdLine()
    End Sub




    Public Overridable Sub Main()
        ' Main reads the block's fields and either runs an M98/M99 jump, a modal motion, a canned
        ' cycle, or a G28/G50 action.
        G90Per = 1

        GOther = ""

        ''''M98、M99
        If strM = "98" Or strM = "97" Or strM = "99" Then
            M9897()
            Exit Sub
        End If
        '''''
        If strG <> "" Then
            ' findG may change the modal mG_1 or set GOther and G7X; blocks without a G word keep
            ' the previous modal motion.
            findG(strG)
        End If
        If GOther = "" Then
            If strX <> "" And IsNumeric(strX) Then
                moveType.Dnext = CSng(strX)
                mD = CSng(strX)
            End If

            If strZ <> "" And IsNumeric(strZ) Then
                moveType.Lnext = CSng(strZ)
                mL = CSng(strZ)
            End If

            ' U is added to whatever Dnext holds after the X step, so X20 U5 in one block gives
            ' 25, and U alone is relative to the last target.
            If strU <> "" And IsNumeric(strU) Then
                moveType.Dnext = moveType.Dnext + CSng(strU)
                mD = moveType.Dnext
            End If

            If strW <> "" And IsNumeric(strW) Then
                moveType.Lnext = moveType.Lnext + CSng(strW)
                mL = moveType.Lnext
            End If

            If strR <> "" And IsNumeric(strR) Then
                mR = CSng(strR)
            End If

        End If
        ' A block that leaves the target unchanged and asks for no other G code does nothing,
        ' which skips zero-length moves.
        If moveType.Dnow = moveType.Dnext And moveType.Lnow = moveType.Lnext And GOther = "" Then
             Exit Sub
        End If

        If GOther = "" Then
            Select Case mG_1
                Case "00", "01", "02", "03"

                    moveType.mvType = CInt(mG_1)
                    If strR <> "" Then
                        moveType.Rc = mR
                    End If
                    ' The radius is cleared after each move so an R from one arc block does not
                    ' reach the next block.
                    moveType.main()

                    mR = 0
                Case "33"
                    If strP <> "" Then
                        moveType.Fm = CSng(strP)
                    End If

                    If strE <> "" Then
                        ' E is threads per inch and is turned into a lead in millimetres: E8 gives
                        ' 25.4 / 8 = 3.175; when both P and E are present, E wins because it is
                        ' applied second.
                        moveType.Fm = CSng(25.4 / CSng(strE))
                    End If

                    moveType.mvType = 4
                    moveType.mS = mS
                    ' Threading uses the spindle speed to time the feed, so a speed of zero or
                    ' below stops the block with a message before any motion.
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
                    If strP <> "" Then
                        fp = CSng(strP)
                    End If

                    If strE <> "" Then

                        fp = CSng(25.4 / CSng(strE))

                    End If

                    doG92(fp)
            End Select
        End If


        Select Case GOther
            Case "28", "30"
                ' G28 and G30 both run the same reference return.
                doG28()
                Exit Sub
            Case "50"
                doG50()
                Exit Sub
            Case Else
        End Select


        If G7X > 0 Then
            'G71 Case
            Select Case G7X
                Case 71

                    ' Each cycle gets a fresh object for every block, so no cycle state carries
                    ' over from an earlier call.
                    Dim clsG71_1a As New ClsG71_928()

                    clsG71_1a.main()



                    G7X = 0

                Case 72

                    Dim clsg72_928_1 As New ClsG72_928()

                    'G72 Case
                    clsg72_928_1.main()

                    G7X = 0

                Case 75
                    Dim clsG75_928_1 As New ClsG75_928
                    clsG75_928_1.main()
                    G7X = 0
                End Select

        End If


        Select Case GOther
             Case "50"
                doG50()
            Case Else
        End Select

    End Sub


    Public Overrides Sub findG(ByVal Gcode As String)
        Select Case Gcode
            Case "00", "0"
                mG_1 = "00"
            Case "01", "1"
                mG_1 = "01"
            Case "02", "2"
                '''In MIL case,Reverse
                mG_1 = "03"
            Case "03", "3"
                '''In MIL case,Reverse
                mG_1 = "02"
            Case "32", "33"
                mG_1 = Gcode

            ' Canned cycles are modal like G00 to G03, so following X/Z blocks repeat the cycle
            ' through Main.
            Case "90", "92", "94"
                mG_1 = Gcode
            Case "98", "99"
                mG_98 = Gcode
            Case "71", "72", "73", "75", "76"

                G7X = CInt(Gcode)
                GOther = Gcode

            ' G30 is stored as "28" so Main handles both codes with one reference return.
            Case 28, 30
                GOther = "28"
            Case 50, 51
                GOther = Gcode

        End Select


        ' R is kept only for the G90, G92 and G94 modes; any other mode clears it.
        If mG_1 <> "90" And mG_1 <> "92" And mG_1 <> "94" Then
            mR = 0
        End If

    End Sub


    Protected Sub doG50()
        Dim strU As String = ""
        Dim strW As String = ""
        Dim HLr As String
        Dim LLr As String
        Dim offset As Double
        HLr = ""
        LLr = ""
        Dim J As Short
        ' The block's words are scanned in order; if a letter appears twice, the last value wins.
        For J = 0 To UBound(LineAr)
            If Left(LineAr(J), 1) = "X" Then
                HLr = LineAr(J).Substring(1)
            End If
            If Left(LineAr(J), 1) = "Z" Then
                LLr = LineAr(J).Substring(1)
            End If


            If Left(LineAr(J), 1) = "U" Then
                strU = LineAr(J).Substring(1)
            End If
            If Left(LineAr(J), 1) = "W" Then
                strW = LineAr(J).Substring(1)
            End If
        Next J


        If LLr <> "" Then

            ' Z sets the current position to a new value by shifting the offset: Lnow 100 with Z50
            ' gives offset 50, so offL grows by 50, the displayed and stored current positions
            ' drop by 50, and Lnext moves by the same amount so the pending target keeps its place
            ' relative to the tool.
            offset = moveType.Lnow - CDbl(LLr)

            frmMain.offL = frmMain.offL + offset


            frmMain.txtLnow.Text = CDbl(frmMain.txtLnow.Text) - offset
            moveType.Lnow = CType(LLr, Single)


            moveType.Lnext = CType(moveType.Lnext - offset, Single)


        End If
        If strW <> "" Then

            ' W shifts the current position by the given amount: W-10 gives offset 10, so Lnow and
            ' Lnext both fall by 10.
            offset = CDbl(strW) * -1

            frmMain.offL = frmMain.offL + offset
            frmMain.txtLnow.Text = CDbl(frmMain.txtLnow.Text) - offset
            moveType.Lnow = CType(moveType.Lnow - offset, Single)
            moveType.Lnext = CType(moveType.Lnext - offset, Single)
        End If

        GOther = ""
    End Sub

    Protected Sub doG28()
        Dim strU As String = ""
        Dim strW As String = ""
        Dim HLr As String
        Dim LLr As String
        HLr = ""
        LLr = ""
        Dim J As Short
        For J = 0 To UBound(LineAr)
            If Left(LineAr(J), 1) = "X" Then
                HLr = LineAr(J).Substring(1)
            End If
            If Left(LineAr(J), 1) = "Z" Then
                LLr = LineAr(J).Substring(1)
            End If


            If Left(LineAr(J), 1) = "U" Then
                strU = LineAr(J).Substring(1)
            End If
            If Left(LineAr(J), 1) = "W" Then
                strW = LineAr(J).Substring(1)
            End If
        Next J


        ' Both legs of the return are rapid moves.
        moveType.mvType = 0

        ' With absolute X and Z, the tool first goes to that intermediate point and then to the
        ' reference position frmMain.Dref, frmMain.Lref.
        If HLr <> "" And LLr <> "" Then
            moveType.Lnext = CType(LLr, Single)
            moveType.Dnext = CType(HLr, Single)

            moveType.main()

            ' After an emergency stop the second leg is skipped, and the final check leaves GOther
            ' set.
            If Esp = True Then Exit Sub

            moveType.Dnext = frmMain.Dref
            moveType.Lnext = frmMain.Lref
            moveType.main()
        End If


        ' With only X, Z stays where it is on both legs and only the X axis returns to Dref.
        If LLr = "" And HLr <> "" Then
            moveType.Lnext = moveType.Lnow
            moveType.Dnext = CType(HLr, Single)

            moveType.main()
            If Esp = True Then Exit Sub

            moveType.Dnext = frmMain.Dref
            moveType.Lnext = moveType.Lnow
            moveType.main()
        End If

        If HLr = "" And LLr <> "" Then
            moveType.Dnext = moveType.Dnow
            moveType.Lnext = CType(LLr, Single)

            moveType.main()
            If Esp = True Then Exit Sub

            moveType.Lnext = frmMain.Lref
            moveType.Dnext = moveType.Dnow
            moveType.main()
        End If
        ' The incremental forms add U and W to the current position before the same two-leg
        ' return; a block with both absolute and incremental words runs both sequences one after
        ' the other.
        If strU <> "" And strW <> "" Then

            moveType.Lnext = CType((CDbl(strW) + moveType.Lnow), Single)
            moveType.Dnext = CType((CDbl(strU) + moveType.Dnow), Single)
            moveType.main()
            If Esp = True Then Exit Sub

            moveType.Dnext = frmMain.Dref
            moveType.Lnext = frmMain.Lref
            moveType.main()
        End If
        If strW = "" And strU <> "" Then
            moveType.Lnext = moveType.Lnow
            moveType.Dnext = CType((CDbl(strU) + moveType.Dnow), Single)
            moveType.main()

            If Esp = True Then Exit Sub

            moveType.Dnext = frmMain.Dref
            moveType.Lnext = moveType.Lnow
            moveType.main()
        End If

        If strU = "" And strW <> "" Then
            moveType.Dnext = moveType.Dnow
            moveType.Lnext = CType((CDbl(strW) + moveType.Lnow), Single)
            moveType.main()
            If Esp = True Then Exit Sub

            moveType.Lnext = frmMain.Lref
            moveType.Dnext = moveType.Dnow
            moveType.main()
        End If
        If Esp = True Then Exit Sub
        GOther = ""
    End Sub

    Public Sub M9897()
        Dim s As String
        Dim isM97 As Boolean
        ' A new call starts its pass count and its repeat count again, so with no L the first M99 returns.
        If strM = "98" Then doneTm = 0 : tm = 0
        If strP <> "" Then
            ' P names the target block by N number; runNumber is set to one less than the index
            ' findN returns.
            s = "N" & strP
            oldRunnumber = frmMain.frmPrg1.runNumber
            newRunnumber = findN(s, False) - 1

            frmMain.frmPrg1.runNumber = newRunnumber
        End If

        If strL <> "" And IsNumeric(strL) Then
            tm = CInt(strL)
        End If

        If strM = "99" Then
            doneTm = doneTm + 1
            ' With L3, the first two M99 passes jump back to the subprogram start and the third
            ' returns to oldRunnumber.
            If doneTm < tm Then
                frmMain.frmPrg1.runNumber = newRunnumber
            Else
                frmMain.frmPrg1.runNumber = oldRunnumber
            End If

        End If

        If strM = "M97" Then
            isM97 = True

        End If


    End Sub

End Class
