''' <summary>
''' Simulates a lathe thread-cutting cycle as a series of diameter passes; in the base class each
''' pass is handed to lineAll.doG92. main parses the cycle's words into the protected fields and
''' decides between outside and inside threading from the start diameter. It then runs rough passes
''' whose depth grows with the square root of the pass number until the finishing allowance is
''' reached, followed by nn equal finishing passes that end on the finished diameter. The subclasses
''' override main to read other word sets or R variables into the same fields. A reset during any
''' pass clears G7X and abandons the cycle.
''' </summary>
Public Class ClsG76

   ' G76 thread cutting cycle, two blocks:
   ' G76 P(first two digits: finishing passes) Q(minimum cutting depth) R(finishing allowance)
   ' G76 X Z R(taper) P(thread height) Q(first cutting depth) F(lead)

   Protected P1 As String           ' first two digits: number of finishing passes
   ''' <summary>
   ''' Kept as a string so that main can take its first two characters as the finishing-pass count.
   ''' </summary>
   Protected Q1 As Single          ' minimum cutting depth
   Protected R1 As Single          ' finishing allowance

   Protected D2 As Single          ' Finished dia
   Protected L2 As Single           ' Finished length
   Protected R2 As Single          ' conical difference
   Protected P2 As Single          ' thread height
   Protected Q2 As Single          ' Depth cutting
   Protected F2 As Single          ' feeding speed

   Protected D0 As Single
   Protected L0 As Single
   Protected nn As Short
   Protected CutMin As Single       ' min cutting depth
   Protected Hx As Single           ' Radius change value 
   Protected Rd As Single           ' Rd, prepare cut-out amount 
   Protected firstCut As Single     ' first cutting amount 
   Protected Fs As Single           ' spin speed 
   Protected inSide As Boolean

   Public Overridable Sub main()
      Dim tmp2 As Single
      Dim i As Short
      Dim finish As Boolean
      Dim arcLen As Single
      Dim tmpd As Single

      Dim splitChars As String = " "
      Dim S() As String
      ' During M98 the words come from the sub program form rather than the main program.
      Dim prg As frmPrg = If(Line_GSK980New.M98, frmMain.frmPrg_sub, frmMain.frmPrg1)
      S = Split(prg.prgLns(prg.runNumber), splitChars)
      Dim S_next() As String
      ' The second block is the line after the current one. Substring(1) below throws on an empty
      ' word, for example one produced by doubled spaces.
      S_next = Split(prg.prgLns(prg.runNumber + 1), splitChars)

      '----------------------------------------------
      D0 = moveType.Dnow
      L0 = moveType.Lnow

      For i = 0 To UBound(S)
         Dim tmps As String = S(i).Substring(1)
         Select Case S(i).Chars(0)
            Case "P"
               P1 = tmps
            Case "Q"
               Q1 = tmps
            Case "R"
               R1 = tmps
         End Select
      Next i

      For i = 0 To UBound(S_next)
         Dim tmps As String = S_next(i).Substring(1)
         Select Case S_next(i).Chars(0)

            Case "X"
               D2 = tmps
            Case "Z"
               L2 = tmps
            Case "R"
               R2 = tmps
            Case "P"
               ' P is given in 0.001 mm, so P1200 gives a thread height of 1.2.
               P2 = tmps / 1000
            Case "Q"
               Q2 = tmps

            Case "F"
               F2 = tmps

         End Select
      Next i
      ' For example, P020060 gives "02", so there are two finishing passes.
      nn = CInt(Microsoft.VisualBasic.Left(P1, 2))
      CutMin = Q1 / 1000
      ' Doubled to a diameter: Q400 gives 0.8 mm on the diameter for the first pass.
      firstCut = (Q2 * 2) / 1000

      '**** IMPORTANT  D0 > D2 MEANS INSIDE IS FALSE
      D0 = moveType.Dnow
      L0 = moveType.Lnow

      i = 1
      ' Starting outside the finished diameter means an external thread. Otherwise the signs are
      ' flipped so that the same formulas move the diameter upward.
      If D0 > D2 Then
         inSide = False
      Else
         inSide = True
         firstCut = -1 * firstCut
         P2 = -1 * P2
         CutMin = -1 * CutMin
      End If
      Do
         ' With D2=20, P2=1.2 and firstCut=0.8, the passes are 21.6, 22.4-0.8*1.414=21.27,
         ' 22.4-0.8*1.732=21.01, and so on, each cutting less than the last.
         tmpd = D2 + 2 * P2 - firstCut * Math.Sqrt(i)
         ' tmp2 holds the previous pass diameter. When two passes would differ by less than
         ' 2*CutMin, the step is forced to 2*CutMin; with CutMin=0.1, a step from 21.01 becomes
         ' 20.81.
         If i > 1 And Math.Abs(tmp2 - tmpd) < Math.Abs(CutMin * 2) Then
            tmpd = tmp2 - CutMin * 2
         End If
         i = i + 1
         tmp2 = tmpd
         lineAll.mR = R2
         lineAll.mD = tmpd
         lineAll.mL = L2
         moveType.Fm = F2
         moveType.mS = lineAll.mS
         ' The taper R2, the target diameter and length are set on lineAll first, because doG92
         ' cuts from those values.
         lineAll.doG92(F2)
         If reset Then
            Line_GSK980New.G7X = Nothing
            Exit Sub
         End If

         If inSide Then
            ' The roughing loop ends on the pass that reaches the finishing allowance, after that
            ' pass has been cut.
            If tmpd >= D2 - R1 * 2 Then
               finish = True
            End If
         Else
            If tmpd <= D2 + R1 * 2 Then
               finish = True
            End If
         End If
      Loop Until finish = True
      ' With R1=0.1 and nn=2, arcLen=0.1, so the finishing passes are 20.1 and then 20.0 = D2.
      arcLen = R1 * 2 / nn ' finished change step of isometric circle thread

      If inSide Then arcLen = -1 * arcLen
      tmpd = D2 + (nn - 1) * arcLen  ' add last one

      ' cutting until 
      For i = 1 To nn
         'step 2 Cut thread by finished cutting to D1 (finished )
         lineAll.mR = R2
         lineAll.mD = tmpd
         lineAll.mL = L2
         moveType.Fm = F2
         moveType.mS = lineAll.mS
         lineAll.doG92(F2)
         If reset Then
            Line_GSK980New.G7X = Nothing
            Exit Sub
         End If
         tmpd = tmpd - arcLen
      Next i
      ' Cleared so that later cycles start from the outside default.
      inSide = False
   End Sub

End Class

''' <summary>
''' Same cycle driven by one block whose words are C, X, Z, I, K, U, V, Q and F.
''' </summary>
Public Class ClsG76_Hnc
   Inherits ClsG76


   Public Overrides Sub main()
      Dim i As Short
      Dim finish As Boolean
      Dim arcLen As Single
      Dim tmpd As Single
      Dim tmp2 As Single

      Dim S() As String
      ' All words are read from the current line of the main program only.
      S = Split(frmMain.frmPrg1.prgLns(frmMain.frmPrg1.runNumber), " ")

      D0 = moveType.Dnow
      L0 = moveType.Lnow

      For i = 0 To UBound(S)
         Dim tmps As String = S(i).Substring(1)
         Select Case S(i).Chars(0)

            Case "C"
               ' C sets the finishing-pass count directly.
               nn = tmps
            Case "X"
               D2 = tmps
            Case "Z"
               L2 = tmps
            Case "I"
               R2 = tmps
            Case "K"
               ' K is stored unscaled, unlike P in the base class.
               P2 = tmps
            Case "U"
               R1 = tmps
            Case "V"
               Q1 = tmps
            Case "Q"
               Q2 = tmps

            Case "F"
               F2 = tmps

         End Select
      Next i

      '*** NOTICE THIS difference
      CutMin = Q1
      ' No 0.001 scaling is applied here, so Q and V are taken as millimetres; firstCut is still
      ' doubled to a diameter.
      firstCut = Q2 * 2


      '**** IMPORTANT  D0 > D2 MEANS INSIDE IS FALSE
      D0 = moveType.Dnow
      L0 = moveType.Lnow

      i = 1
      If D0 > D2 Then
         inSide = False
      Else
         inSide = True
         firstCut = -1 * firstCut
         P2 = -1 * P2
         CutMin = -1 * CutMin
      End If
      Do
         tmpd = D2 + 2 * P2 - firstCut * Math.Sqrt(i)
         If i > 1 And Math.Abs(tmp2 - tmpd) < Math.Abs(CutMin * 2) Then
            tmpd = tmp2 - CutMin * 2
         End If
         i = i + 1
         tmp2 = tmpd
         lineAll.mR = R2
         lineAll.mD = tmpd
         lineAll.mL = L2
         moveType.Fm = F2
         moveType.mS = lineAll.mS
         lineAll.doG92(F2)
         If reset Then
            Line_Gsk980.G7X = Nothing
            Exit Sub
         End If

         If inSide Then
            If tmpd >= D2 - R1 * 2 Then
               finish = True
            End If
         Else
            If tmpd <= D2 + R1 * 2 Then
               finish = True
            End If
         End If
      Loop Until finish = True
      arcLen = R1 * 2 / nn ' finished change step of isometric circle thread

      If inSide Then arcLen = -1 * arcLen
      tmpd = D2 + (nn - 1) * arcLen  ' add last one

      ' cutting until 
      For i = 1 To nn
         'step 2 Cut thread by finished cutting to D1 (finished )
         lineAll.mR = R2
         lineAll.mD = tmpd
         lineAll.mL = L2
         moveType.Fm = F2
         moveType.mS = lineAll.mS
         lineAll.doG92(F2)
         If reset Then
            Line_Gsk980.G7X = Nothing
            Exit Sub
         End If
         tmpd = tmpd - arcLen
      Next i
      inSide = False
   End Sub



End Class


''' <summary>
''' Thread cycle driven by hzV(100) to hzV(113), moved through moveType instead of doG92.
''' </summary>
Public Class ClsG76_Sms
   Inherits ClsG76

   ' SMS thread cycle, parameters read from R100 to R113

   Public Overrides Sub main()
      Dim i As Short

      Dim tmp1 As Single
      Dim d0Tmp As Single

      ' Chosen so that hzV(113) passes reach a depth of hzV(111)-hzV(106). For example,
      ' (1.0-0.1)/sqrt(4)=0.45 gives a depth of 0.9 at pass 4.
      firstCut = (hzV(111) - hzV(106)) / Math.Sqrt(hzV(113))
      L0 = hzV(101) + hzV(109)
      D0 = moveType.Dnow

      D2 = hzV(102)
      L2 = hzV(103) - hzV(110)
      ' Half the difference between the end and start diameters.
      R2 = (hzV(102) - hzV(100)) / 2
      ' Used below as the feed of the cutting move.
      P2 = hzV(104)

      ' get inside
      Select Case hzV(105)
         Case 1 ' = 1
            inSide = False
         Case 2 ' = -1
            inSide = True
         ' Any other value only shows a message, and inSide keeps its previous value.
         Case Else
            MsgBox("R105取值错误！")
      End Select

      d0Tmp = hzV(102)
      tmp1 = hzV(100)

      ' Rapid approach to the start Z, 2 beyond the start diameter on the side being cut.
      moveType.Lnext = L0
      If inSide Then
         moveType.Dnext = tmp1 - 2
      Else
         moveType.Dnext = tmp1 + 2
      End If
      moveType.mvType = 0
      moveType.main()

      ' One more pass than hzV(113); that extra pass goes to the full depth hzV(111).
      For i = 1 To hzV(113) + 1
         ' depth of this pass
         If inSide Then
            ' Lnext is still L0 here, so this is a radial rapid at the start Z. With tmp1=20, pass
            ' 1 of an outside thread reaches 20-0.9=19.1.
            moveType.Dnext = (tmp1 + 2.0 * (firstCut * Math.Sqrt(i)))
         Else
            moveType.Dnext = (tmp1 - 2.0 * (firstCut * Math.Sqrt(i)))
         End If

         ' On the last pass the depth is set to the full hzV(111); with hzV(111)=1.0, an outside
         ' thread ends at 18.0.
         If i = hzV(113) + 1 Then
            If inSide Then
               moveType.Dnext = tmp1 + 2.0 * hzV(111)
            Else
               moveType.Dnext = tmp1 - 2.0 * hzV(111)
            End If
         End If

         moveType.main()
         If inSide Then
            ' The end diameter gets the same depth offset from d0Tmp, which carries the taper
            ' along the move.
            moveType.Dnext = (d0Tmp + 2.0 * (firstCut * Math.Sqrt(i)))
         Else
            moveType.Dnext = (d0Tmp - 2.0 * (firstCut * Math.Sqrt(i)))
         End If
         If i = hzV(113) + 1 Then
            If inSide Then
               moveType.Dnext = d0Tmp + 2.0 * hzV(111)
            Else
               moveType.Dnext = d0Tmp - 2.0 * hzV(111)
            End If
         End If
         moveType.Lnext = L2
         moveType.Fm = P2
         moveType.mS = lineAll.mS
         ' mvType 4 moves to L2 at feed P2; the other moves in this loop use mvType 0.
         moveType.mvType = 4
         moveType.main()

         If reset Then 'Stop
            Line_GSK980New.G7X = Nothing
            Exit Sub
         End If

         ' return R
         If inSide Then
            ' Retract 2 beyond hzV(102) before returning along Z.
            moveType.Dnext = (hzV(102) - 2)			' Back a depth
         Else
            moveType.Dnext = (hzV(102) + 2)			' Back a depth
         End If
         moveType.mvType = 0
         moveType.main()
         If reset Then 'Stop
            Line_GSK980New.G7X = Nothing
            Exit Sub
         End If

         moveType.Lnext = L0     ' Back to Start Z
         moveType.mvType = 0
         moveType.main()

         If reset Then 'Stop
            Line_GSK980New.G7X = Nothing
            Exit Sub
         End If
      Next i

      inSide = False
   End Sub

End Class
