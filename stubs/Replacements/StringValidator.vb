' Small replacement for the outside library StringValidator (StringValidator.RegExSV), written
' for this project because no package registry serves it. It holds only the members the project
' calls (frmBio.vb, the UDDT script check): IsAlphaNumeric and Dispose.
Imports System.Text.RegularExpressions

Namespace StringValidator.RegExSV

    Public Class StringValidator
        Implements IDisposable

        ' Letters A-Z / a-z and digits 0-9 only, at least one of them, over the whole string (\z, so
        ' a trailing line break does not pass either).
        Private Shared ReadOnly AlphaNumeric As New Regex("^[A-Za-z0-9]+\z", RegexOptions.CultureInvariant)

        ''' <summary>
        ''' True when the text is made only of letters and digits. Nothing, an empty string, spaces,
        ''' underscores, punctuation and line breaks all give False.
        ''' </summary>
        Public Function IsAlphaNumeric(ByVal text As String) As Boolean
            If String.IsNullOrEmpty(text) Then Return False
            Return AlphaNumeric.IsMatch(text)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
