' Stand-in for Microsoft Excel's object model (no COM here), used by CompareXLS and BradeVik: a
' Marshal module in the global namespace, so unqualified Marshal.ReleaseComObject calls in the
' callers bind here before the System.Runtime.InteropServices import.

Namespace Global

    Public Module Marshal

        ''' <summary>
        ''' Hands a COM object (or Nothing) on to the framework; the stand-in's own objects hold no
        ''' COM reference, so for them it returns 0, the count a fully released object has.
        ''' </summary>
        Public Function ReleaseComObject(ByVal o As Object) As Integer
            If o Is Nothing OrElse System.Runtime.InteropServices.Marshal.IsComObject(o) Then
                Return System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
            End If
            Return 0
        End Function

    End Module

End Namespace
