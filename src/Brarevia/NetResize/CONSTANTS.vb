Namespace Brarevia.NetResize

    ''' <summary>
    ''' Keywords a control's Tag can hold to keep one aspect of it out of the resize. The Tag is
    ''' compared upper-cased, so the keywords match in any case.
    ''' </summary>
    Friend NotInheritable Class CONSTANTS

        Public Const NORESIZELOCATION As String = "NORESIZELOCATION"
        Public Const NORESIZESIZE As String = "NORESIZESIZE"
        Public Const NORESIZEFONT As String = "NORESIZEFONT"
        Public Const NORESIZECHILD As String = "NORESIZECHILD"

        Private Sub New()
        End Sub

    End Class

End Namespace
