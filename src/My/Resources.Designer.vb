Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>Strongly typed access to the strings in Resources.resx.</summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property strShowHostApp() As String
            Get
                Return ResourceManager.GetString("strShowHostApp")
            End Get
        End Property

        Friend ReadOnly Property strHideHostApp() As String
            Get
                Return ResourceManager.GetString("strHideHostApp")
            End Get
        End Property

        Friend ReadOnly Property strExit() As String
            Get
                Return ResourceManager.GetString("strExit")
            End Get
        End Property

        Friend ReadOnly Property XmlHdrHeartbeat() As String
            Get
                Return ResourceManager.GetString("XmlHdrHeartbeat")
            End Get
        End Property

        Friend ReadOnly Property XmlHdrStatusUpdate() As String
            Get
                Return ResourceManager.GetString("XmlHdrStatusUpdate")
            End Get
        End Property

        Friend ReadOnly Property XmlHdrNewTagData() As String
            Get
                Return ResourceManager.GetString("XmlHdrNewTagData")
            End Get
        End Property

        Friend ReadOnly Property XmlHdrTagStateChange() As String
            Get
                Return ResourceManager.GetString("XmlHdrTagStateChange")
            End Get
        End Property

        Friend ReadOnly Property LogStrStnStatusUpTime() As String
            Get
                Return ResourceManager.GetString("LogStrStnStatusUpTime")
            End Get
        End Property

        Friend ReadOnly Property LogStrStnStatusIsEnabled() As String
            Get
                Return ResourceManager.GetString("LogStrStnStatusIsEnabled")
            End Get
        End Property

        Friend ReadOnly Property LogStrStnStatusIsRunning() As String
            Get
                Return ResourceManager.GetString("LogStrStnStatusIsRunning")
            End Get
        End Property

        Friend ReadOnly Property LogStrStnStatusReaderIsOnLine() As String
            Get
                Return ResourceManager.GetString("LogStrStnStatusReaderIsOnLine")
            End Get
        End Property

        Friend ReadOnly Property LogStrTagAge() As String
            Get
                Return ResourceManager.GetString("LogStrTagAge")
            End Get
        End Property

        Friend ReadOnly Property LogStrTag() As String
            Get
                Return ResourceManager.GetString("LogStrTag")
            End Get
        End Property

        Friend ReadOnly Property LogStrTagStationName() As String
            Get
                Return ResourceManager.GetString("LogStrTagStationName")
            End Get
        End Property

        Friend ReadOnly Property LogStrTagReaderId() As String
            Get
                Return ResourceManager.GetString("LogStrTagReaderId")
            End Get
        End Property

        Friend ReadOnly Property LogStrAntennaId() As String
            Get
                Return ResourceManager.GetString("LogStrAntennaId")
            End Get
        End Property

        Friend ReadOnly Property UnknownStationName() As String
            Get
                Return ResourceManager.GetString("UnknownStationName")
            End Get
        End Property

        Friend ReadOnly Property LogStrExceptionInThread() As String
            Get
                Return ResourceManager.GetString("LogStrExceptionInThread")
            End Get
        End Property

        Friend ReadOnly Property LogStrExceptionInThreadStnMsgProc() As String
            Get
                Return ResourceManager.GetString("LogStrExceptionInThreadStnMsgProc")
            End Get
        End Property

        Friend ReadOnly Property LogStrUnrecognizedStnMsgType() As String
            Get
                Return ResourceManager.GetString("LogStrUnrecognizedStnMsgType")
            End Get
        End Property

        Friend ReadOnly Property LogStrNullXmlMsgInMsgProc() As String
            Get
                Return ResourceManager.GetString("LogStrNullXmlMsgInMsgProc")
            End Get
        End Property

        Friend ReadOnly Property LogStrFailedEnqueueStnStatusEvent() As String
            Get
                Return ResourceManager.GetString("LogStrFailedEnqueueStnStatusEvent")
            End Get
        End Property

        Friend ReadOnly Property LogStrNoDataQueueForStnStatusEvent() As String
            Get
                Return ResourceManager.GetString("LogStrNoDataQueueForStnStatusEvent")
            End Get
        End Property

        Friend ReadOnly Property LogStrFailedEnqueueReaderEvent() As String
            Get
                Return ResourceManager.GetString("LogStrFailedEnqueueReaderEvent")
            End Get
        End Property

        Friend ReadOnly Property LogStrNoDataQueueForReaderEvent() As String
            Get
                Return ResourceManager.GetString("LogStrNoDataQueueForReaderEvent")
            End Get
        End Property

        Friend ReadOnly Property LogStrExceptionInBuildStnStatus() As String
            Get
                Return ResourceManager.GetString("LogStrExceptionInBuildStnStatus")
            End Get
        End Property

        Friend ReadOnly Property LogStrExceptionInBuildTagObs() As String
            Get
                Return ResourceManager.GetString("LogStrExceptionInBuildTagObs")
            End Get
        End Property

    End Module
End Namespace
