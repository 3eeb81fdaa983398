''' <summary>
''' Roughing that cuts along X and steps along Z (G72 style). It reuses the G71 contour table, so
''' only the loop direction differs. Each pass rapids to Z, feeds to the contour X plus U2, follows
''' the contour, backs off R1 in Z and rapids back to D0.
''' </summary>
Public Class ClsG72_Hnc
   Inherits ClsG71_Hnc

   ' IMPORTATN *** this class reference to G71 class with only difference in running loop direction

   Public Overrides Sub runG71()
      '----------------------
      '   run g72 instead
      '--------------------------
      Dim y As Single
      Dim G72 As New ClsG72
      ' The helper gets this same contour table, so calD(y) below works on this contour.
      G72.G71Data_1 = G71Data_1

      '-------------------------------
      'INIT
      If G71Data_1(0).Dn > G71Data_1(UBound(G71Data_1)).Dn Then
         Inside = False
      Else
         Inside = True
      End If
      y = G71Data_1(0).Ln + W2
      ' On the first pass runG71_3 follows the contour points up to lastReachY. Later passes end
      ' at the start point of the previous pass instead.
      firstCut = True
      moveType.Dnow = D0
      moveType.Lnow = L0

      ' W1 is expected positive, since y counts down. Example: L0=10, W1=2, W2=0.5, first Ln=0
      ' gives y = 7.5, 5.5, 3.5, 1.5.
      For y = (L0 - W1 - W2) To (G71Data_1(0).Ln + W2) Step -W1
' Axis increment W1 to cutout a line
' start with +W1 and go until reaching end point
'==============================

         'step 1
         '----------------
         ' Rapid move to approach Y, Z

         moveType.mvType = "00"
         moveType.Dnext = D0
         ' The approach Z keeps the Z allowance W2 above the cut line y.
         moveType.Lnext = y + W2
         moveType.main()
         If reset Then Exit Sub


         'Step 2
         '----------------------------
         ' Linear move to X of the contour at Y (+U/2)

         moveType.mvType = "01"
         ' The target X is the contour diameter at y plus the radial allowance U2, which is
         ' negated for inside work.
         moveType.Dnext = G72.calD(y) + U2
         moveType.main()
         If reset Then Exit Sub

         'Step 3
         '--------------------
         ' Move similar part of G71 to Z (Y), X (Y) Step1

         lastReachY = reachY
         runG71_3(y)

         'Step 4
         '---------------------
         ' Move Z by R1

         moveType.mvType = "01"
         moveType.Lnext = moveType.Lnow + R1
         moveType.main()
         If reset Then Exit Sub

         'Step 5
         '---------------------
         ' return to X=D0

         moveType.mvType = "00"
         moveType.Dnext = D0
         moveType.main()
         If reset Then Exit Sub
         ' Save where this pass entered the contour. The next pass finishes its contour follow
         ' here, so the passes join up.
         lastL = y + W2
         lastD = G72.calD(y) + U2
         firstCut = False
      Next y

   End Sub

   ''' <summary>
   ''' Finds the first contour point reached at y, then follows the points from reachY to lastReachY
   ''' with the allowances added. If no point matches, reachY keeps its previous value.
   ''' </summary>
   Private Sub runG71_3(ByVal y As Single)
      ' run G71 step 3
      ' *** Notice that this function is same as G71 in circle direction

      Dim i As Short
      ' get reachy & beyond y
      '-------------------------
      For i = 0 To UBound(G71Data_1)
         If (y >= G71Data_1(i).Ln And Inside) Or _
            (y <= G71Data_1(i).Ln And Not Inside) Then
            reachY = i
            Exit For
         End If
      Next i

      '--------------------------------
      If lastReachY = Nothing Then
         lastReachY = UBound(G71Data_1)
         If reachY = UBound(G71Data_1) Then
            lastL = G71Data_1(reachY).Ln
            lastD = G71Data_1(reachY).Dn
         End If
      End If
      'lastReachY has been added a U2, W2

      ' linear move add U2, W2 except the last point

      If reachY = lastReachY Then
         moveType.mvType = G71Data_1(reachY).Gcd
         moveType.Lnext = lastL
         moveType.Dnext = lastD
         moveType.Rc = G71Data_1(reachY).Rn
         moveType.main()
         If reset Then Exit Sub
      Else
         For i = reachY To lastReachY
            moveType.mvType = G71Data_1(i).Gcd
            moveType.Lnext = G71Data_1(i).Ln + W2
            moveType.Dnext = G71Data_1(i).Dn + U2
            moveType.Rc = G71Data_1(i).Rn

            ' On a later pass the last point is replaced by the previous pass's start point, so
            ' the tool stops where that cut began.
            If i = lastReachY And Not firstCut Then
               moveType.mvType = G71Data_1(i).Gcd
               moveType.Lnext = lastL
               moveType.Dnext = lastD
               moveType.Rc = G71Data_1(i).Rn
            End If

            moveType.main()
            If reset Then Exit Sub
         Next i
      End If
   End Sub
End Class

''' <summary>
''' Register-driven roughing/finishing. R105 picks the cycle: 1-3 rough only, 5-7 finish only, 9-11
''' both. The middle code of each group (2, 6, 10) runs G72 and leaves Inside unchanged.
''' </summary>
Public Class ClsG71_Sms
   Inherits ClsG71_Hnc

   Private cutType As Short

   Public Overrides Sub main()
      D0 = moveType.Dnow
      L0 = moveType.Lnow
      getData()
      ' With the contour file unread there is nothing to cut.
      If G71Data_1 Is Nothing Then Exit Sub
      ' R108 is the infeed and R110 the retraction. R106 serves as both the X and the Z allowance.
      U1 = hzV(108)
      R1 = hzV(110)
      U2 = hzV(106)
      W2 = hzV(106)

      ' feed speed
      If Line_Gsk980.mG_98 = "94" Then
         ' With G94 the feed is per minute as given. With G95 it is per revolution times the
         ' spindle speed, e.g. 0.2 * 500 = 100.
         moveType.Fm = hzV(111)
      ElseIf Line_Gsk980.mG_98 = "95" Then
         moveType.Fm = hzV(111) * Line_Gsk980.mS
      End If

      ' cut type @R105
      Select Case hzV(105)
         Case 1
            cutType = 0
            Line_Gsk980.G7X = 71
            Inside = False
         Case 2
            cutType = 0
            Line_Gsk980.G7X = 72
         Case 3
            cutType = 0
            Line_Gsk980.G7X = 71
            Inside = True

         Case 5
            cutType = 1
            Line_Gsk980.G7X = 71
            Inside = False
         Case 6
            cutType = 1
            Line_Gsk980.G7X = 72
         Case 7
            cutType = 1
            Line_Gsk980.G7X = 71
            Inside = True

         Case 9
            cutType = 3
            Line_Gsk980.G7X = 71
            Inside = False
         Case 10
            cutType = 3
            Line_Gsk980.G7X = 72
         Case 11
            cutType = 3
            Line_Gsk980.G7X = 71
            Inside = True

         ' These codes stop the program before any move. Unlisted values keep the previous cutType
         ' and G7X.
         Case 4, 8, 12
            MsgBox("本软件不支持LCYC95横向内部加工")
            frmMain.ext()
            Exit Sub
      End Select

      '**** IMPORTANT check here
      If Inside Then U2 = -U2
      Line_Gsk980.mF = hzV(111)

      ' U2 is already negated for inside work, so the roughing offsets move toward the axis.
      If Line_Gsk980.G7X = 71 Then
         Select Case cutType
            Case 0
               runG71()
            Case 1
               runG70()
            Case 3
               runG71()
               runG70()
         End Select
      End If

      If Line_Gsk980.G7X = 72 Then
         Dim G72 As New ClsG72_Hnc
         G72.G71Data_1 = G71Data_1
         ' G72 steps in Z, so the R108 infeed becomes its W1.
         G72.W1 = U1
         G72.U2 = U2
         G72.R1 = R1
         G72.W2 = W2
         G72.D0 = D0
         G72.L0 = L0

         Select Case cutType
            Case 0
               G72.runG71()
               ' For cutType 3 the finishing pass reuses the same contour table without
               ' allowances.
               G72 = Nothing
            Case 1
               'G70
               runG70()
            Case 3
               G72.runG71()
               G72 = Nothing
               runG70()
         End Select
      End If

      ' Every cycle ends with a rapid back to the start point captured on entry.
      moveType.Dnext = D0
      moveType.Lnext = L0
      moveType.mvType = 0
      moveType.main()

   End Sub

   ' get data from the sub program and transact to G71 .G71Data()
   Sub getData()
      Dim tmps As String
      Dim mPrgL As String
      Dim oldFileName As String

      ' Reads the .SPF named by line_SmsNew.cName from the main program's folder, one contour
      ' entry per line. Any error is shown in a message box and leaves no contour.
      Try

         '*** IMPORTANT *** run current prg read just current G codes
         ' while run sub prg ,read real current sub prg codes 
         mPrgL = frmMain.frmPrg1.prgFileName
         Dim myFileInf As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(mPrgL)
         tmps = myFileInf.DirectoryName

         oldFileName = tmps & "\" & line_SmsNew.cName & ".SPF"
         frmMain.frmPrg_sub = New frmPrg(oldFileName)

         Dim mPLns() As String
         mPLns = Split(frmMain.frmPrg_sub.prgLines, vbNewLine)
         ' The contour file is only read here; left in frmPrg_sub, a later 运行 in 单段 would run it
         ' as a program of its own.
         frmMain.frmPrg_sub = Nothing

         Dim i As Short
         ReDim G71Data_1(UBound(mPLns))
         ' current line

         G71Data_1(0).Ln = moveType.Lnow   ' = Current .Lnow

         Dim L As New lineCode
         For i = 0 To UBound(mPLns)
            L.cmdLine = mPLns(i)
            L.main()

            With G71Data_1(i)
               .Gcd = L.GM
               ' One-digit codes are padded ("1" becomes "01") to match the "00"/"01" move types.
               If .Gcd.Length = 1 Then .Gcd = "0" & .Gcd
               .Dn = L.D
               .Ln = L.L
               .Rn = L.R
            End With
         Next i

         ' drop the last line when it ends the sub program
         If mPLns(UBound(mPLns)) = "M2" _
            Or mPLns(UBound(mPLns)) = "M02" _
            Or mPLns(UBound(mPLns)) = "M17" _
            Or mPLns(UBound(mPLns)) = "M30" _
            Or mPLns(UBound(mPLns)) = "RET" _
            Then
            ' The terminator match is exact text, so trailing spaces or lower case keep that line
            ' in the table.
            ReDim Preserve G71Data_1(UBound(mPLns) - 1)
         End If
      Catch ex As Exception
         Dim s As String = ex.Message.ToString
         MsgBox(s)
         G71Data_1 = Nothing
      End Try
   End Sub

   ''' <summary>
   ''' Finishing pass along the exact contour points, at the R112 feed.
   ''' </summary>
   Private Sub runG70()
      ' modify feedspeed
      If Line_Gsk980.mG_98 = "94" Then
         moveType.Fm = hzV(112)
      ElseIf Line_Gsk980.mG_98 = "95" Then
         moveType.Fm = hzV(112) * Line_Gsk980.mS
      End If

      Dim i As Short
      For i = 0 To UBound(G71Data_1)
         With G71Data_1(i)
            moveType.Dnext = .Dn
            moveType.Lnext = .Ln
            moveType.Rc = .Rn
            ' A non-numeric code fails this conversion.
            moveType.mvType = CInt(.Gcd)
            moveType.main()
            If reset Then Exit Sub
         End With
      Next i
   End Sub


End Class
