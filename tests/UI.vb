Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's forms live on one thread with a message loop, as in the program; Run hands a
''' test body to it. Message boxes are answered OK and their text kept in Messages.
''' </summary>
Public Module UI
    Private host As Form
    Public Messages As New List(Of String)
    Private pending As New Queue(Of Action)

    Public Sub Run(ByVal body As Action)
        If host Is Nothing Then start()
        Dim err As Exception = Nothing
        host.Invoke(New Action(Sub()
                                   Try
                                       body()
                                   Catch ex As Exception
                                       err = ex
                                   End Try
                               End Sub))
        If err IsNot Nothing Then Throw New TargetInvocationException(err)
    End Sub

    ''' <summary>
    ''' Steps for a user's clicks while a run or a wait pumps messages, one step a timer tick.
    ''' </summary>
    Public Sub Later(ByVal ParamArray steps() As Action)
        For Each s As Action In steps
            pending.Enqueue(s)
        Next
    End Sub

    ''' <summary>
    ''' The main window, shown once as the program starts it: its Load runs the trial check.
    ''' </summary>
    Public Function Main() As frmMain
        Dim f As frmMain = SimuNCLathe2009.My.MyProject.Forms.frmMain
        If Not f.Visible Then f.Show()
        Return f
    End Function

    Private Sub start()
        Dim ready As New ManualResetEvent(False)
        Dim t As New Thread(Sub()
                                host = New Form
                                Dim h As IntPtr = host.Handle
                                Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
                                AddHandler timer.Tick, AddressOf answerBoxes
                                timer.Start()
                                ready.Set()
                                Application.Run()
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        ready.WaitOne()
    End Sub

    Private Sub answerBoxes(ByVal sender As Object, ByVal e As EventArgs)
        ' A step is a user's action on what is open, so nothing is answered in its tick.
        If pending.Count > 0 Then pending.Dequeue()() : Return
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.Close()
            ElseIf f.GetType().Name = "DialogForm" AndAlso f.Visible Then
                f.Close()
            End If
        Next
    End Sub
End Module
