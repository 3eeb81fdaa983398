' Lets the user pick a CNC system and lathe options, storing each choice in shared values
' (hindTool, highSpeed, speedStep, scrawSpeed, ncType) rather than returning a result. ncType is
' saved to My.Settings.nctype whenever a system button becomes checked. On load, the saved value
' re-checks the matching button, and that handler then restores ncType. Closing via Button1 only
' hides the form, so the instance and its state remain.
Partial Public Class frmLathe
    '************************************************************************
    '** 功能：选择数控系统
    '************************************************************************
    Private Sub Option1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Option1.CheckedChanged, Option2.CheckedChanged

        ' Both Option1 and Option2 raise this handler, so any state other than Option1 checked
        ' sets hindTool to True.
        If Option1.Checked Then
            hindTool = False
        Else : hindTool = True
        End If

    End Sub
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton0.CheckedChanged, RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged

        ' CheckedChanged also fires on the button being cleared, so only the newly checked button
        ' applies its preset.
        If sender.checked = True Then
            If sender.name = "RadioButton0" Then
                highSpeed = False
                speedStep = 500
                scrawSpeed = 8

            ElseIf sender.name = "RadioButton1" Then
                highSpeed = False
                speedStep = 5
                scrawSpeed = 4

            ElseIf sender.name = "RadioButton2" Then
                highSpeed = True
                speedStep = 150
                scrawSpeed = 2

            ElseIf sender.name = "RadioButton3" Then
                highSpeed = True
                speedStep = 5
                scrawSpeed = 1

            End If
        End If


    End Sub
    Private Sub _Option3_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Option3_8.CheckedChanged, _Option3_7.CheckedChanged, _Option3_6.CheckedChanged, _Option3_5.CheckedChanged, _Option3_4.CheckedChanged, _Option3_3.CheckedChanged, _Option3_2.CheckedChanged, _Option3_1.CheckedChanged, _Option3_0.CheckedChanged
        If sender.name <> "" Then
            If sender.checked = True Then
                ' The last character of the name is converted to the system number, e.g.
                ' "_Option3_7" gives 7; this works only while indexes stay single digits.
                Dim nct As Integer = Microsoft.VisualBasic.Right(Trim(sender.name), 1)
                ncType = CShort(nct)
                My.Settings.nctype = ncType
            End If
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Only system 3 resets Line_Gsk980.mF before the form hides.
        If ncType = 3 Then
            Line_Gsk980.mF = 0
        End If
        Me.Hide()
    End Sub
    Private Sub Command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click


    End Sub

    Private Sub frmLathe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A saved value outside 0 to 8 checks no button, so ncType keeps its current value.
        Select Case My.Settings.nctype
            Case 0
                _Option3_0.Checked = True
            Case 1
                _Option3_1.Checked = True
            Case 2
                _Option3_2.Checked = True
            Case 3
                _Option3_3.Checked = True
            Case 4
                _Option3_4.Checked = True
            Case 5
                _Option3_5.Checked = True
            Case 6
                _Option3_6.Checked = True
            Case 7
                _Option3_7.Checked = True
            Case 8
                _Option3_8.Checked = True
        End Select

    End Sub

    Private Sub _Option3_8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Option3_8.CheckedChanged

    End Sub
End Class
