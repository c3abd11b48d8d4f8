' Stand-in of the host's forms and their controls: opening a form raises its AfterLoad handler,
' a button's PerformClick its Click handler, as the layout binds them.
Namespace Foxtable.WinForm

    Public Class Form
        Public Property Name As String
        Public Property TableName As String
        Public ReadOnly Property Opened As Boolean
        Public ReadOnly Property Controls As New Dictionary(Of String, Object)
        ''' <summary>The box on another form whose drop-down window this form is.</summary>
        Public ReadOnly Property DropDownBox As DropDownBox
        Friend AfterLoad As String

        Public Sub New()
            _DropDownBox = New DropDownBox With {.Form = Me}
        End Sub

        ''' <summary>
        ''' X and Y are ignored here, while the host opens the form at that screen position.
        ''' </summary>
        Public Sub Open(Optional X As Integer = 0, Optional Y As Integer = 0)
            _Opened = True
            Project.Raise(AfterLoad, New FormEventArgs With {.Form = Me})
        End Sub

        Public Sub OpenTo(Table As String)
            TableName = Table
            Open()
        End Sub

        Public Sub Close()
            _Opened = False
        End Sub
    End Class

    Public Class Button
        Friend Form As Form, Click As String

        Public Sub PerformClick()
            Project.Raise(Click, New ControlEventArgs With {.Sender = Me, .Form = Form})
        End Sub
    End Class

    Public Class TextBox
        Public Property Value As Object
    End Class

    Public Class PictureBox
        Public Property Image As Image
    End Class

    Public Class DropDownBox
        Friend Form As Form
        Public Property Value As Object

        Public Sub CloseDropdown()
            Form.Close()
        End Sub
    End Class
End Namespace

Namespace Foxtable

    Public Class FormEventArgs
        Public Property Form As WinForm.Form
    End Class

    Public Class ControlEventArgs
        Public Property Sender As Object
        Public Property Form As WinForm.Form
    End Class

    Public Class BindingEventArgs
        Public Property Value As Object
    End Class

    Public Class RowColEventArgs
    End Class
End Namespace
