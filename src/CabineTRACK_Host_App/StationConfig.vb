' Holds one station's name, description, alias and IP address, keeping the address only in
' normalized form. Every assignment to IPAddress passes through FormatIPAddress, so text that
' cannot be parsed, or Nothing, is stored as Nothing. The three-argument constructor uses that
' setter, while the copy constructor copies the stored text directly. Compare and CompareTo check
' the four fields one by one, while the = and <> operators compare ToString text.
Imports System.Net

Namespace CabineTRACK_Host_App

    <System.Diagnostics.DebuggerDisplay("{ToString(),nq}")>
    Public Class StationConfig

        Public Name As String
        Public Description As String
        Public StationAlias As String

        Protected mIPAddress As String

        Public Sub New()
            ' Default Constructor
            MyClass.Name = Nothing
            MyClass.Description = Nothing
            MyClass.StationAlias = Nothing
            MyClass.mIPAddress = Nothing
        End Sub

        Public Sub New(Name As String, Description As String, IPAddress As String)
            MyClass.Name = Name
            MyClass.Description = Description
            MyClass.IPAddress = IPAddress
            MyClass.StationAlias = Nothing
        End Sub

        Public Sub New(ByVal StnConfig As StationConfig)
            MyClass.Name = StnConfig.Name
            MyClass.Description = StnConfig.Description
            ' Copies the already normalized field instead of using the setter, so the address is
            ' not parsed again.
            MyClass.mIPAddress = StnConfig.mIPAddress
            MyClass.StationAlias = StnConfig.StationAlias
        End Sub

        Public Property IPAddress() As String
            Get
                Return mIPAddress
            End Get
            Set(ByVal Value As String)
                ' For example, "0:0:0:0:0:0:0:1" is stored as "::1", and text that cannot be
                ' parsed replaces any earlier address with Nothing.
                mIPAddress = FormatIPAddress(Value)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return String.Format("Name: {0}, Desc: {1}, IP: {2}, Alias: {3}", _
                                 New String() {Name, Description, IPAddress, StationAlias})
        End Function

        Public Overloads Shared Function Compare(ByVal sc1 As StationConfig, ByVal sc2 As StationConfig) As Boolean
            ' VB string equality treats Nothing and an empty string as equal, And evaluates every
            ' term, and both arguments must be non-Nothing.
            Return ((sc1.Name = sc2.Name) = True) And _
                   ((sc1.Description = sc2.Description) = True) And _
                   ((sc1.IPAddress = sc2.IPAddress) = True) And _
                   ((sc1.StationAlias = sc2.StationAlias) = True)
        End Function

        Public Overloads Function CompareTo(ByVal StnConfig As StationConfig) As Boolean
            Return StationConfig.Compare(Me, StnConfig)
        End Function

        Public Shared Operator =(ByVal sc1 As StationConfig, ByVal sc2 As StationConfig) As Boolean
            ' Compares the labelled four-field text from ToString, so both operands must be
            ' non-Nothing.
            Return sc1.ToString() = sc2.ToString()
        End Operator

        Public Shared Operator <>(ByVal sc1 As StationConfig, ByVal sc2 As StationConfig) As Boolean
            Return sc1.ToString() <> sc2.ToString()
        End Operator

        ' Format the IP Address to ensure it is valid.
        Protected Shared Function FormatIPAddress(IPAddress As String) As String
            Try
                ' Parse throws on Nothing or malformed text, and the Catch turns either case into
                ' a Nothing result.
                Return Net.IPAddress.Parse(IPAddress).ToString()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class

End Namespace
