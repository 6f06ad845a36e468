' Serializable record of three strings: a job id, a job name and a start time, written in that
' order by DataMember Order values 1 to 3. The start time is kept as text, so no date parsing or
' time zone handling happens here.
Imports CAP.Model.DAO
Imports CAP.Model.Domain

Namespace Model.Presentation
<Runtime.Serialization.DataContractAttribute([Namespace]:="http://datacontracts.example/SqlAgentJobRunning")> _
Public Class SqlAgentJobRunning

    ''' <summary>
    ''' The id is held as a string, so it is serialized exactly as assigned, with no format check.
    ''' </summary>
    Private _jobId As String

    <Runtime.Serialization.DataMemberAttribute(Order:=1)> _
    Public Property JobId() As String
        Get
            Return Me._jobId
        End Get
        Set(ByVal value As String)
            Me._jobId = value
        End Set
    End Property

    Private _JobName As String

    <Runtime.Serialization.DataMemberAttribute(Order:=2)> _
    Public Property JobName() As String
        Get
            Return Me._JobName
        End Get
        Set(ByVal value As String)
            Me._JobName = value
        End Set
    End Property

    Private _StartTime As String

    <Runtime.Serialization.DataMemberAttribute(Order:=3)> _
    Public Property StartTime() As String
        Get
            Return Me._StartTime
        End Get
        Set(ByVal value As String)
            Me._StartTime = value
        End Set
    End Property


End Class
End Namespace
