Imports System.Threading
Imports BradeVik

''' <summary>
''' cSpellCheck through the Word stand-in, which cSpellCheck creates with CreateObject. The clipboard
''' round trip needs an STA thread. The stand-in puts the first suggestion of the dictionary
''' (hunspell-en-us) in place of each unknown word: "Thai" for "Thsi" and "stet" for "tset".
''' </summary>
<Collection("Clipboard")>
Public Class SpellCheckTests

    Private Delegate Function SpellFunction(ByRef sStr As String) As Boolean

    ''' <summary>
    ''' Runs fCheck on an STA thread and returns its result; the text comes back in sText.
    ''' </summary>
    Private Shared Function RunOnSta(ByVal fCheck As SpellFunction, ByRef sText As String) As Boolean
        Dim bResult As Boolean
        Dim sCopy As String = sText
        Dim oThread As New Thread(Sub() bResult = fCheck(sCopy))

        oThread.SetApartmentState(ApartmentState.STA)
        oThread.IsBackground = True
        oThread.Start()
        Assert.True(oThread.Join(30000), "the spell check did not finish (a message box may be open)")
        sText = sCopy
        Return bResult
    End Function

    <Fact>
    Public Sub SpellCheckCorrectsText()
        Dim sText As String = "Thsi is a tset"

        Assert.True(RunOnSta(AddressOf cSpellCheck.SpellCheck, sText))
        Assert.Equal("Thai is a stet", sText)
    End Sub

    <Fact>
    Public Sub EntireSpellCheckCorrectsText()
        Dim sText As String = "Thsi is a tset"

        Assert.True(RunOnSta(AddressOf cSpellCheck.EntireSpellCheck, sText))
        Assert.Equal("Thai is a stet", sText)
    End Sub

    <Fact>
    Public Sub EmptyTextIsRefused()
        Dim sText As String = ""

        Assert.False(RunOnSta(AddressOf cSpellCheck.SpellCheck, sText))
        Assert.False(RunOnSta(AddressOf cSpellCheck.EntireSpellCheck, sText))
        Assert.Equal("", sText)
    End Sub

End Class
