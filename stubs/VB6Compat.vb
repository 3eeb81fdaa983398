' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6), which is not to be had here:
' the control arrays frmMain's designer builds and the fixed-length string UserLog passes to SHGetFolderPath.
Imports System.ComponentModel

Namespace Global.Microsoft.VisualBasic.Compatibility.VB6
    Public Class BaseControlArray
        Inherits Component
        Implements ISupportInitialize
        Private controls As New Dictionary(Of Short, Control)

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal ctl As Control, ByVal index As Short)
            controls(index) = ctl
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Short) As Control
            Get
                Return controls(index)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>
        ''' This stub leaves BeginInit and EndInit empty, so no control events are hooked, unlike
        ''' the compatibility library, whose control arrays forward their controls' events as array
        ''' events.
        ''' </summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits BaseControlArray
        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class LabelArray
        Inherits BaseControlArray
        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class FixedLengthString
        Private length As Integer
        Private text As String

        Public Sub New(ByVal length As Integer)
            Me.length = length
            text = New String(" "c, length)
        End Sub

        Public Property Value() As String
            Get
                Return text
            End Get
            Set(ByVal value As String)
                text = Left(value & New String(" "c, length), length)
            End Set
        End Property
    End Class
End Namespace
