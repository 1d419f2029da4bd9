' Stand-in for the Enterprise Library Validation block
' (Microsoft.Practices.EnterpriseLibrary.Validation), which no registry serves. No validation
' rules are declared anywhere in this program, so Validate gives empty results.
Namespace Microsoft.Practices.EnterpriseLibrary.Validation

    Public NotInheritable Class Validation
        Public Shared Function Validate(ByVal target As Object) As ValidationResults
            Return New ValidationResults()
        End Function
    End Class

    Public Class ValidationResults
        Implements IEnumerable(Of ValidationResult)

        Private ReadOnly _results As New List(Of ValidationResult)

        Public Sub AddResult(ByVal result As ValidationResult)
            _results.Add(result)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ValidationResult) Implements IEnumerable(Of ValidationResult).GetEnumerator
            Return _results.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ValidationResult
        Public Sub New(ByVal message As String, ByVal target As Object, ByVal key As String, ByVal tag As String, ByVal validator As Validator)
            ' Only the message is kept, where Enterprise Library's ValidationResult also keeps the
            ' target, key, tag and validator it is given.
            Me.Message = message
        End Sub

        Public ReadOnly Property Message() As String
    End Class

    Public MustInherit Class Validator
    End Class

End Namespace
