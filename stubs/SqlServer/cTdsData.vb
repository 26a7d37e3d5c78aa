' Part of the SQL Server stand-in (see mSqlServer.vb): reads the fields of a TDS request and
' writes the tokens of a TDS reply (all little-endian, text as UCS-2).

''' <summary>
''' Reads the fields of one request message.
''' </summary>
Public Class cTdsReader
    Private mabData() As Byte
    Private miPos As Integer

    Public Sub New(ByVal abData() As Byte, ByVal iPos As Integer)
        mabData = abData
        miPos = iPos
    End Sub

    Public ReadOnly Property AtEnd() As Boolean
        Get
            Return miPos >= mabData.Length
        End Get
    End Property

    Public Function ReadByte() As Byte
        miPos += 1
        Return mabData(miPos - 1)
    End Function

    Public Function ReadBytes(ByVal iCount As Integer) As Byte()
        Dim abValue(iCount - 1) As Byte
        Array.Copy(mabData, miPos, abValue, 0, iCount)
        miPos += iCount
        Return abValue
    End Function

    Public Function ReadUShort() As Integer
        miPos += 2
        Return BitConverter.ToUInt16(mabData, miPos - 2)
    End Function

    Public Function ReadInt() As Integer
        miPos += 4
        Return BitConverter.ToInt32(mabData, miPos - 4)
    End Function

    Public Function ReadLong() As Long
        miPos += 8
        Return BitConverter.ToInt64(mabData, miPos - 8)
    End Function

    Public Function ReadText(ByVal iChars As Integer) As String
        Return Encoding.Unicode.GetString(ReadBytes(iChars * 2))
    End Function

    ''' <summary>
    ''' Text with a one-byte character count in front (B_VARCHAR).
    ''' </summary>
    Public Function ReadBText() As String
        Return ReadText(ReadByte())
    End Function
End Class

''' <summary>
''' Collects the tokens of one reply message.
''' </summary>
Public Class cTdsWriter
    Private moStream As New MemoryStream
    Private moOut As New BinaryWriter(moStream, Encoding.Unicode)
    Private miLastDoneStatus As Integer = -1

    Public ReadOnly Property Writer() As BinaryWriter
        Get
            Return moOut
        End Get
    End Property

    Public Function ToArray() As Byte()
        moOut.Flush()
        Return moStream.ToArray()
    End Function

    Public Sub WriteText(ByVal sText As String)
        moOut.Write(Encoding.Unicode.GetBytes(sText))
    End Sub

    Public Sub WriteBText(ByVal sText As String)
        moOut.Write(CByte(sText.Length))
        WriteText(sText)
    End Sub

    Public Sub WriteUsText(ByVal sText As String)
        moOut.Write(CUShort(sText.Length))
        WriteText(sText)
    End Sub

    ''' <summary>
    ''' A token with a two-byte length in front of its body.
    ''' </summary>
    Public Sub WriteToken(ByVal byToken As Byte, ByVal oBody As cTdsWriter)
        Dim abBody() As Byte = oBody.ToArray()
        moOut.Write(byToken)
        moOut.Write(CUShort(abBody.Length))
        moOut.Write(abBody)
    End Sub

    ''' <summary>
    ''' DONE, DONEPROC or DONEINPROC; the place of its status is kept so that the last one of a
    ''' reply can be marked final.
    ''' </summary>
    Public Sub WriteDone(ByVal byToken As Byte, ByVal iStatus As Integer, ByVal iCurCmd As Integer, ByVal lCount As Long)
        moOut.Write(byToken)
        moOut.Flush()
        miLastDoneStatus = CInt(moStream.Position)
        moOut.Write(CUShort(iStatus))
        moOut.Write(CUShort(iCurCmd))
        moOut.Write(lCount)
    End Sub

    ''' <summary>
    ''' Clears the "more" bit of the last DONE written; False when there was none.
    ''' </summary>
    Public Function EndWithLastDone() As Boolean
        If miLastDoneStatus < 0 Then Return False
        moOut.Flush()
        Dim abData() As Byte = moStream.GetBuffer()
        abData(miLastDoneStatus) = CByte(abData(miLastDoneStatus) And &HFE)
        Return True
    End Function

    Public Sub WriteError(ByVal iNumber As Integer, ByVal byClass As Byte, ByVal sMessage As String)
        Dim oBody As New cTdsWriter
        With oBody.Writer
            .Write(iNumber)
            .Write(CByte(1))
            .Write(byClass)
            oBody.WriteUsText(sMessage)
            oBody.WriteBText(Environment.MachineName)
            oBody.WriteBText("")
            .Write(1)
        End With
        WriteToken(&HAA, oBody)
    End Sub
End Class
