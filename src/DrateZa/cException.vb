Option Strict On
Option Explicit On


Public Class cException

#Region "private variables"
    Private mbWriteToLog As Boolean
    Private mbShowMessage As Boolean
#End Region

    ''' <summary>
    ''' Shows the message only when ShowMessage is set, then logs the rest of the exception text
    ''' only when WriteToLog is set.
    ''' </summary>
    Public Sub HandleException(ByVal ex As Exception)

        If mbShowMessage Then
            MsgBox(ex.Message, MsgBoxStyle.Information, My.Application.Info.Title)
        End If

        If mbWriteToLog Then
            Dim ipos As Int32
            ' InStr is 1-based but Substring is 0-based, so ipos + Len + 1 skips the message and
            ' the two characters after it. For a message at position 12 with length 5, logging
            ' starts at index 18. When nothing follows the message (no stack trace, no inner
            ' exception) the start is held at the end of the text, so nothing more is added.
            ipos = InStr(ex.ToString, ex.Message)
            My.Application.Log.WriteException(ex, TraceEventType.Error, ex.ToString.Substring(Math.Min(ipos + Len(ex.Message) + 1, Len(ex.ToString))))
        End If
    End Sub

    'to initialize variables
    Public Sub New()
        MyBase.New()

        ' By default errors are logged but never shown.
        mbShowMessage = False
        mbWriteToLog = True
    End Sub

#Region "property set&get"
    Public Property ShowMessage() As Boolean
        Get
            Return mbShowMessage
        End Get
        Set(ByVal Value As Boolean)
            mbShowMessage = Value
        End Set
    End Property
    Public Property WriteToLog() As Boolean
        Get
            Return mbWriteToLog
        End Get
        Set(ByVal Value As Boolean)
            mbWriteToLog = Value
        End Set
    End Property
#End Region

End Class
