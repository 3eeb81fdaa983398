' Parses one program line into an end point D, L, plus C, R and the last G or M value; G01_c and
' G01_r use it to read the next line's end point.
Option Explicit On

Public Class lineCode
    Public cmdLine As String
    Public lineA() As String
    Public D As Single
    Public L As Single
    Public C As Single
    Public R As Single
    Public GM As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal m_cmdLine As String)
        cmdLine = m_cmdLine
        main()
    End Sub

    ''' <summary>
    ''' R and C are cleared on each call but D and L are not. So U and W, and X and Z in the Siemens
    ''' U/W mode, add to what the instance already holds, starting from 0 on a new one.
    ''' </summary>
    Public Sub main()
        lineA = Split(cmdLine, " ")
        R = 0 : C = 0
        Dim i As Short, sTmp As String
        For i = 0 To UBound(lineA)
            If lineA(i) = "" Then Continue For
            sTmp = lineA(i).Substring(1)
            Select Case lineA(i)(0)
                Case "G"c, "M"c
                    GM = sTmp
                Case "X"c
                    ' In the U/W mode X and Z are added to the point before, like U and W.
                    If Not (ncType = 3 And line_Siemens.UW) Then D = CSng(sTmp)
                    If ncType = 3 And line_Siemens.UW Then D += CSng(sTmp) 'For 西门子系统增加U、W编程
                Case "Z"c
                    If Not (ncType = 3 And line_Siemens.UW) Then L = CSng(sTmp)
                    If ncType = 3 And line_Siemens.UW Then L += CSng(sTmp) 'For西门子系统增加U、W编程
                Case "U"c
                    D += CSng(sTmp) 'For 西门子系统增加U、W编程
                Case "W"c
                    L += CSng(sTmp) 'For西门子系统增加U、W编程
                Case "R"c
                    ' For ncType 3 an R word is skipped; the radius comes only from a CR= word.
                    If ncType = 3 Then Continue For
                    R = CSng(sTmp)
                Case "C"c
                    If ncType <> 3 Then
                        C = CSng(sTmp)
                    Else                     '西门子系统直接编程圆弧终点坐标时，半径将作为圆弧的角点出现。
                        If Left(lineA(i), 3) = "CR=" Then R = CSng(Right(lineA(i), lineA(i).Length - 3))
                    End If
            End Select
        Next
    End Sub

End Class
