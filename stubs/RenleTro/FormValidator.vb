' Stand-in for the maker's RenleTro Windows Forms validator, written from how the program's files
' call it.
Imports System.Net
Imports System.Text.RegularExpressions

Namespace RenleTro.Windows.Forms

    ''' <summary>
    ''' Checks the text of input controls. A control whose (trimmed) text fails its rule gets an error
    ''' mark beside it; the mark goes when the text is valid again. Each check raises ControlValidated.
    ''' </summary>
    Public Class FormValidator
        Public Event ControlValidated(Ctrl As Control, IsValid As Boolean)

        Private Class Rule
            Public Ctrl As Control
            Public Check As Func(Of String, Boolean)
            Public Message As String
        End Class

        Private ReadOnly mRules As New List(Of Rule)
        Private ReadOnly mMarks As New ErrorProvider() With {.BlinkStyle = ErrorBlinkStyle.NeverBlink}

        ''' <summary>
        ''' Puts InitialValue in the control and checks its text against Pattern (a regular expression
        ''' over the whole trimmed text) when the control loses focus, and also while typing when
        ''' ValidateWhileTyping.
        ''' </summary>
        Public Sub AddValidator(Ctrl As Control, InitialValue As String, Pattern As String, ValidateWhileTyping As Boolean)
            Dim Expr As New Regex(Pattern)
            Add(Ctrl, InitialValue, Function(Text) Expr.IsMatch(Text), "The value is not valid here.", ValidateWhileTyping)
        End Sub

        ''' <summary>Puts InitialValue in the control and requires an IPv4 address such as 192.168.1.20.</summary>
        Public Sub AddIPAddressValidator(Ctrl As Control, InitialValue As String)
            Add(Ctrl, InitialValue, AddressOf IsIPv4Address, "Enter an IP address such as 192.168.1.20.", True)
        End Sub

        ''' <summary>Checks every control, marks the failing ones, focuses the first of them; True when all pass.</summary>
        Public Function ValidateAll() As Boolean
            Dim FirstBad As Control = Nothing
            For Each R As Rule In mRules.ToArray()
                If Not Validate(R) AndAlso FirstBad Is Nothing Then FirstBad = R.Ctrl
            Next
            If FirstBad IsNot Nothing Then FirstBad.Focus()
            Return FirstBad Is Nothing
        End Function

        Private Sub Add(Ctrl As Control, InitialValue As String, Check As Func(Of String, Boolean), Message As String, WhileTyping As Boolean)
            Dim R As New Rule With {.Ctrl = Ctrl, .Check = Check, .Message = Message}
            mRules.Add(R)
            Ctrl.Text = If(InitialValue, String.Empty)
            AddHandler Ctrl.Validating, Sub(sender As Object, e As System.ComponentModel.CancelEventArgs) Validate(R)
            If WhileTyping Then AddHandler Ctrl.TextChanged, Sub(sender As Object, e As EventArgs) Validate(R)
        End Sub

        Private Function Validate(R As Rule) As Boolean
            Dim Valid As Boolean = R.Check(If(R.Ctrl.Text, String.Empty).Trim())
            mMarks.SetError(R.Ctrl, If(Valid, String.Empty, R.Message))
            RaiseEvent ControlValidated(R.Ctrl, Valid)
            Return Valid
        End Function

        Private Shared Function IsIPv4Address(Text As String) As Boolean
            Dim Address As IPAddress = Nothing
            Return Regex.IsMatch(Text, "^\d{1,3}(\.\d{1,3}){3}$") AndAlso IPAddress.TryParse(Text, Address)
        End Function
    End Class
End Namespace
