Imports TALMEBEX.Infrastructure.Interface.Services
Imports Microsoft.Practices.EnterpriseLibrary.Validation

Namespace TALMEBEX.Infrastructure.Library.EntityTranslators

    ''' <summary>
    ''' A translator between one screen entity type and one service object type, both ways.
    ''' </summary>
    Public MustInherit Class EntityMapperTranslator(Of TBusinessEntity, TServiceEntity)
        Implements IEntityTranslator

        Public Function CanTranslate(ByVal targetType As Type, ByVal sourceType As Type) As Boolean Implements IEntityTranslator.CanTranslate
            ' Matches exact types in either direction with Is, so a subclass of either entity
            ' type, or an array of them, does not match.
            Return (targetType Is GetType(TBusinessEntity) AndAlso sourceType Is GetType(TServiceEntity)) _
                OrElse (targetType Is GetType(TServiceEntity) AndAlso sourceType Is GetType(TBusinessEntity))
        End Function

        Public Function Translate(ByVal service As IEntityTranslatorService, ByVal targetType As Type, ByVal source As Object) As Object Implements IEntityTranslator.Translate
            ' The direction is chosen from the target type alone; any other target goes to
            ' BusinessToService, where DirectCast throws InvalidCastException if the source is not
            ' a TBusinessEntity.
            If targetType Is GetType(TBusinessEntity) Then Return ServiceToBusiness(service, DirectCast(source, TServiceEntity))
            Return BusinessToService(service, DirectCast(source, TBusinessEntity))
        End Function

        ''' <summary>
        ''' Both hooks receive the translator service so an override can translate nested members,
        ''' such as child arrays, through the same registry.
        ''' </summary>
        Protected MustOverride Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As TBusinessEntity) As TServiceEntity
        Protected MustOverride Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As TServiceEntity) As TBusinessEntity
    End Class

End Namespace

Namespace TALMEBEX.Infrastructure.Library

    ''' <summary>
    ''' Translates with the registered translator that fits the source's type and the target type;
    ''' arrays element by element.
    ''' </summary>
    Public Class EntityTranslatorService
        Implements IEntityTranslatorService

        Private ReadOnly _translators As New List(Of IEntityTranslator)

        Public Sub RegisterEntityTranslator(ByVal translator As IEntityTranslator) Implements IEntityTranslatorService.RegisterEntityTranslator
            ' Registration order matters: duplicates are kept, and the first translator whose
            ' CanTranslate accepts the pair is used.
            _translators.Add(translator)
        End Sub

        Public Function Translate(Of T)(ByVal source As Object) As T Implements IEntityTranslatorService.Translate
            Return DirectCast(Translate(GetType(T), source), T)
        End Function

        Private Function Translate(ByVal targetType As Type, ByVal source As Object) As Object
            ' A Nothing source, whether at the top or as an array element, translates to Nothing.
            If source Is Nothing Then Return Nothing
            ' Uses the source's runtime type, not the declared type.
            Dim translator As IEntityTranslator = _translators.FirstOrDefault(Function(x) x.CanTranslate(targetType, source.GetType()))
            If translator IsNot Nothing Then Return translator.Translate(Me, targetType, source)
            ' Reached only when no translator takes the array pair as a whole: translating a
            ' FamilyClinic() of two items to cFamilyClinic() builds a new two-slot cFamilyClinic
            ' array and fills both slots by recursion through the element translator; an empty
            ' array gives an empty array.
            If targetType.IsArray AndAlso TypeOf source Is Array Then
                Dim items As Array = DirectCast(source, Array)
                Dim result As Array = Array.CreateInstance(targetType.GetElementType(), items.Length)
                For index As Integer = 0 To items.Length - 1
                    result.SetValue(Translate(targetType.GetElementType(), items.GetValue(index)), index)
                Next
                Return result
            End If
            ' Also raised from inside the array loop when one element has no translator, so the
            ' partly filled array is discarded.
            Throw New InvalidOperationException("No translator from " & source.GetType().FullName & " to " & targetType.FullName & ".")
        End Function
    End Class

End Namespace

Namespace TALMEBEX.Infrastructure.Library.ExceptionManagement

    ''' <summary>
    ''' A validation result that names the fields it concerns and the values for its message's
    ''' placeholders.
    ''' </summary>
    Public Class WICValidationResult
        Inherits ValidationResult

        Public Sub New(ByVal fieldIDs As List(Of String), ByVal message As String, ByVal target As Object, ByVal key As String, ByVal tag As String, ByVal validator As Validator)
            MyBase.New(message, target, key, tag, validator)
            Me.FieldIDs = fieldIDs
        End Sub

        Public ReadOnly Property FieldIDs() As List(Of String)
        ''' <summary>
        ''' Starts as an empty array rather than Nothing.
        ''' </summary>
        Public Property Parameters() As Object() = New Object() {}
    End Class

End Namespace
