''' <summary>
''' Grooving: pecks from the current Z toward L2 in steps of Q_F. Each peck rapids to D0, feeds to
''' D2 and rapids back. The cycle ends with a groove at L2 and a return to the start point.
''' </summary>
Public Class ClsG75

   ' G75 grooving cycle, data read from the next block: X Z P Q F

   Protected R1 As Single      'Ek retraction amount
   Protected R2 As Single      'Ed retraction amount

   Protected P2 As Short         'Ei radial amount
   Protected Q2 As Short         'Ek Z step amount (0.001 mm)
   Protected F2 As Short         'Ef

   Protected D2 As Single      'X Coordinate
   Protected L2 As Single      'Z Coordinate

   Protected D0 As Single      'current X
   Protected L0 As Single      'current Z
   Protected Inside As Boolean

   Sub main()
      Dim i As Single
      Dim Q_F As Single

      '-----------------------------
      ' initial G75 Data
      '---------------------------------
      G75Data()
      ' Q2 is in 0.001 mm, so Q500 gives a 0.5 mm step. As a Short it cannot exceed 32.767 mm.
      Q_F = Q2 / 1000


      L0 = moveType.Lnow                      'Remind current Z
      D0 = moveType.Dnow

      ' The loop only moves toward smaller Z. If L2 is above L0 no peck is cut here.
      For i = L0 To L2 Step -Q_F
         'first move to X current d0 and Zi
         moveType.mvType = "00"
         moveType.Dnext = D0
         moveType.Lnext = i
         moveType.main()
         If reset Then Exit For

         moveType.mvType = "01"
         moveType.Dnext = D2
         moveType.Lnext = i
         moveType.main()
         If reset Then Exit For

         ' go back

         moveType.mvType = "00"
         moveType.Dnext = D0
         moveType.Lnext = i
         moveType.main()
         If reset Then Exit For

      Next i

      ' The last peck rarely lands exactly on L2 (exact Single comparison), so a final groove is
      ' cut there.
      If moveType.Lnext <> L2 Then
         moveType.mvType = "00"
         moveType.Dnext = D0
         moveType.Lnext = L2
         moveType.main()

         If reset Then GoTo L1
         moveType.mvType = "01"
         moveType.Dnext = D2
         moveType.Lnext = L2
         moveType.main()

         If reset Then GoTo L1


         moveType.mvType = "00"
         moveType.Dnext = D0
         moveType.Lnext = L2
         moveType.main()

      End If

L1:
      ' On reset G7X is cleared and the tool is not returned to the start.
      If reset Then ' Stop
         Line_Gsk980.G7X = Nothing
         Exit Sub
      End If ' run back to initial position
      moveType.mvType = "00"
      moveType.Dnext = D0
      moveType.Lnext = L0
      moveType.main()
   End Sub

   ' Get G75 data from next line
   Overridable Sub G75Data()
      ' Parameters come from the block after the current one in the running program, the sub
      ' program during M98. The first character of each word is the address. An empty word from
      ' doubled spaces throws.
      Dim i As Short

      Dim splitChars As String = " "
      Dim S() As String

      '----------------------------------------------
      Dim prg As frmPrg = If(Line_GSK980New.M98, frmMain.frmPrg_sub, frmMain.frmPrg1)
      S = Split(prg.prgLns(prg.runNumber + 1), splitChars)


      D0 = moveType.Dnow
      L0 = moveType.Lnow
      For i = 0 To UBound(S)
         Dim tmps As String = S(i).Substring(1)
         Select Case S(i).Chars(0)

            Case "X"
               D2 = tmps
            Case "Z"
               L2 = tmps
            Case "P"
               P2 = CInt(tmps)
            Case "Q"
               Q2 = CInt(tmps)
            Case "F"
               F2 = CInt(tmps)
         End Select
      Next i

      ' Nothing equals 0 here, so Z0 is treated like a missing Z. A missing Q gives a 0.001 mm
      ' step, so the loop cannot get a zero step.
      If L2 = Nothing Then L2 = L0
      If Q2 = Nothing Then Q2 = 1
   End Sub
End Class

''' <summary>
''' Reads the current block. E is the step in mm, e.g. E0.5 gives Q2=500. No defaults for Z or the
''' step are applied here.
''' </summary>
Public Class ClsG75_928
   Inherits ClsG75

   Public Overrides Sub G75Data()
      Dim i As Short

      Dim splitChars As String = " "
      Dim S() As String

      S = Split(frmMain.frmPrg1.prgLns(frmMain.frmPrg1.runNumber), splitChars)

      D0 = moveType.Dnow
      L0 = moveType.Lnow
      For i = 0 To UBound(S)
         Dim tmps As String = S(i).Substring(1)
         Select Case S(i).Chars(0)

            Case "X"
               D2 = tmps
            Case "Z"
               L2 = tmps
               '*** IMPORTANT
               ' Like G92
               ' In Fanuc Data as given value is Xaa.Xbb and real is Xaa000.Xbb000
               ' SO when fetch data from HZ Language, change to Real data
            Case "E"
               Q2 = CSng(tmps) * 1000

            Case "F"
               F2 = CInt(tmps)
         End Select
      Next i
   End Sub
End Class
