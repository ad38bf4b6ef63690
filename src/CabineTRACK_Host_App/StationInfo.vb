' Groups a station's configuration with an optional status and control object, exposing the
' configuration's name, description and address, and the status's online flag, as read-only
' properties.
Imports System.Net

Namespace CabineTRACK_Host_App
    Public Class StationInfo

        Public StnConfig As StationConfig
        Public StnCtrl As StationControl
        Public StnStatus As StationStatus

        Public Sub New(StnConfig As StationConfig)
            ' Status and control start as Nothing, so IsOnLine reports False until StnStatus is
            ' assigned.
            Me.New(StnConfig, Nothing, Nothing)
        End Sub

        Public Sub New(StnConfig As StationConfig, StnStatus As StationStatus, StnCtrl As StationControl)
            Me.StnConfig = StnConfig
            Me.StnCtrl = StnCtrl
            Me.StnStatus = StnStatus
        End Sub

        Public ReadOnly Property Name() As String
            Get
                ' Reads through StnConfig, which must be set before Name, Description or IPAddress
                ' is used.
                Return StnConfig.Name
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return StnConfig.Description
            End Get
        End Property

        Public ReadOnly Property IPAddress() As String
            Get
                Return StnConfig.IPAddress
            End Get
        End Property

        Public ReadOnly Property IsOnLine() As Boolean
            Get
                If StnStatus IsNot Nothing Then
                    Return StnStatus.IsOnLine
                Else
                    Return False
                End If
            End Get
        End Property

    End Class
End Namespace
