' Stand-in for the library's hidden string table: the real texts are not part of this code.
' GetString answers a placeholder made from the id, distinct and non-empty for each id, so every
' caller (rule table, window property name, About box texts, fonts and image key) runs on it.
Imports System.Globalization

Namespace [Shared]
    Friend NotInheritable Class StringResources

        Private Sub New()
        End Sub

        Public Shared Function GetString(ByVal id As Integer) As String
            Return "string" & id.ToString(CultureInfo.InvariantCulture)
        End Function

    End Class
End Namespace
