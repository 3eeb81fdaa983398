''' <summary>
''' Another format that reuses ClsFmtPrg0's CheckPrg scan. It swaps the G lists and uses no
''' keywords, variable mark, operators or linear letters.
''' </summary>
Public Class ClsFmtPrg1
    Inherits SimuNCLathe2009.ClsFmtPrg0

    Public Sub New(ByVal prgStr As String)
        MyBase.New(prgStr)
    End Sub

    Friend Overrides Sub setData()
        keywordStr = ""
        funcStr = ""
        goodG = "0 00 1 01 2 02 3 03 4 04 33 50 90 92 94 71 72 75 96 97 98 99"
        cantG = "32 26 27 29 51 74 93"

        vMark = ""
        LinearStr = ""
        ' With LinearStr empty, axis letters such as X and Z are routed to checkOther.
        otherStr = "N M S T F X U Z W R P E Q I K L"
        compStr = ""
        mathStr = ""

    End Sub

    Friend Overrides Function dospace2(ByVal prgTxt As String) As String
        Return prgTxt


    End Function

   
End Class
