' Stand-in for the Composite UI Application Block (Microsoft.Practices.CompositeUI), which no
' registry serves: the work item tree with its services, items, smart parts and workspaces, and
' the building of objects in a work item. Only the members that this program calls are here.
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports Microsoft.Practices.ObjectBuilder

Namespace Microsoft.Practices.CompositeUI

    ''' <summary>
    ''' A node of the work item tree: it holds services, items, smart parts and workspaces, and
    ''' builds objects with their dependencies. Event topics are shared by the whole tree.
    ''' </summary>
    Public Class WorkItem
        Friend ParentItem As WorkItem
        Private ReadOnly _topics As New Dictionary(Of String, EventTopic)

        Public Sub New()
            Services = New ServiceCollection(Me)
            WorkItems = New ManagedObjectCollection(Of WorkItem)(Me, False)
            Items = New ManagedObjectCollection(Of Object)(Me, True)
            SmartParts = New ManagedObjectCollection(Of Object)(Me, False)
            Workspaces = New WorkspaceCollection(Me)
        End Sub

        Public ReadOnly Property Parent() As WorkItem
            Get
                Return ParentItem
            End Get
        End Property

        Public ReadOnly Property Services() As ServiceCollection
        Public ReadOnly Property WorkItems() As ManagedObjectCollection(Of WorkItem)
        Public ReadOnly Property Items() As ManagedObjectCollection(Of Object)
        Public ReadOnly Property SmartParts() As ManagedObjectCollection(Of Object)
        Public ReadOnly Property Workspaces() As WorkspaceCollection

        Private ReadOnly Property Root() As WorkItem
            Get
                Dim item As WorkItem = Me
                Do While item.ParentItem IsNot Nothing
                    item = item.ParentItem
                Loop
                Return item
            End Get
        End Property

        Private Function Topic(ByVal name As String) As EventTopic
            Dim topics As Dictionary(Of String, EventTopic) = Root._topics
            Dim found As EventTopic = Nothing
            If Not topics.TryGetValue(name, found) Then
                found = New EventTopic()
                topics.Add(name, found)
            End If
            Return found
        End Function

        ''' <summary>
        ''' Makes an object of the type with the constructor marked InjectionConstructor, else the
        ''' parameterless one, else the only public one, then builds it up.
        ''' </summary>
        Friend Function Build(ByVal type As Type) As Object
            Dim constructors As ConstructorInfo() = type.GetConstructors()
            Dim constructor As ConstructorInfo = constructors.FirstOrDefault(Function(c) c.IsDefined(GetType(InjectionConstructorAttribute), False))
            If constructor Is Nothing Then constructor = If(type.GetConstructor(Type.EmptyTypes), constructors.Single())
            Dim arguments As Object() = constructor.GetParameters().Select(Function(p) Resolve(p.ParameterType, p.IsDefined(GetType(ServiceDependencyAttribute), False))).ToArray()
            Dim item As Object = constructor.Invoke(arguments)
            If TypeOf item Is WorkItem Then DirectCast(item, WorkItem).ParentItem = Me
            BuildUp(item)
            Return item
        End Function

        Private Function Resolve(ByVal type As Type, ByVal isService As Boolean) As Object
            If Not isService Then Return Build(type)
            If type Is GetType(WorkItem) Then Return Me
            Return Services.Get(type, True)
        End Function

        ''' <summary>
        ''' Fills the ServiceDependency and CreateNew properties, joins the item's publications and
        ''' subscriptions to their topics and puts it into Items.
        ''' </summary>
        Friend Sub BuildUp(ByVal item As Object)
            For Each prop As PropertyInfo In item.GetType().GetProperties()
                If prop.IsDefined(GetType(ServiceDependencyAttribute), True) Then prop.SetValue(item, Resolve(prop.PropertyType, True), Nothing)
                If prop.IsDefined(GetType(CreateNewAttribute), True) Then prop.SetValue(item, Build(prop.PropertyType), Nothing)
            Next
            Const Members As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly
            Dim type As Type = item.GetType()
            Do While type IsNot Nothing
                For Each info As EventInfo In type.GetEvents(Members)
                    For Each publication As EventPublicationAttribute In info.GetCustomAttributes(GetType(EventPublicationAttribute), False)
                        Topic(publication.Topic).AddPublication(item, info)
                    Next
                Next
                For Each method As MethodInfo In type.GetMethods(Members)
                    For Each subscription As EventSubscriptionAttribute In method.GetCustomAttributes(GetType(EventSubscriptionAttribute), False)
                        Topic(subscription.Topic).AddSubscription(item, method, subscription.Thread)
                    Next
                Next
                type = type.BaseType
            Loop
            Items.List.Add(item)
        End Sub

        Friend Sub TearDown(ByVal item As Object)
            For Each eventTopic As EventTopic In Root._topics.Values
                eventTopic.Remove(item)
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Items, smart parts or child work items of a work item. Only removal from Items ends an
    ''' object's publications and subscriptions.
    ''' </summary>
    Public Class ManagedObjectCollection(Of TItem As Class)
        Implements IEnumerable(Of TItem)

        Private ReadOnly _owner As WorkItem
        Private ReadOnly _isItems As Boolean
        Friend ReadOnly List As New List(Of TItem)

        Friend Sub New(ByVal owner As WorkItem, ByVal isItems As Boolean)
            _owner = owner
            _isItems = isItems
        End Sub

        Public Function AddNew(Of T As TItem)() As T
            Dim item As T = DirectCast(_owner.Build(GetType(T)), T)
            If Not _isItems Then List.Add(item)
            Return item
        End Function

        Public Sub Remove(ByVal item As TItem)
            If _isItems Then _owner.TearDown(item)
            List.Remove(item)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of TItem) Implements IEnumerable(Of TItem).GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Services by the type they are registered as; Get looks in the parents too.
    ''' </summary>
    Public Class ServiceCollection
        Private ReadOnly _owner As WorkItem
        Private ReadOnly _services As New Dictionary(Of Type, Object)

        Friend Sub New(ByVal owner As WorkItem)
            _owner = owner
        End Sub

        Public Sub Add(Of TService)(ByVal serviceInstance As TService)
            ' A second Add for the same type silently replaces the first here, where CAB's
            ' ServiceCollection throws an ArgumentException for a type already registered.
            _services(GetType(TService)) = serviceInstance
        End Sub

        Public Function AddNew(Of TService)() As TService
            Return AddNew(Of TService, TService)()
        End Function

        Public Function AddNew(Of TService, TRegisterAs)() As TService
            Dim service As TService = DirectCast(_owner.Build(GetType(TService)), TService)
            _services(GetType(TRegisterAs)) = service
            Return service
        End Function

        Public Function [Get](Of TService)(Optional ByVal ensureExists As Boolean = False) As TService
            Return DirectCast([Get](GetType(TService), ensureExists), TService)
        End Function

        Friend Function [Get](ByVal serviceType As Type, ByVal ensureExists As Boolean) As Object
            Dim item As WorkItem = _owner
            Dim service As Object = Nothing
            Do While item IsNot Nothing
                If item.Services._services.TryGetValue(serviceType, service) Then Return service
                item = item.Parent
            Loop
            ' A missing service throws InvalidOperationException in this stub, where CAB throws
            ' its ServiceMissingException.
            If ensureExists Then Throw New InvalidOperationException("The service " & serviceType.FullName & " is not available.")
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Workspaces by name; a name not found here is looked up in the parents.
    ''' </summary>
    Public Class WorkspaceCollection
        Private ReadOnly _owner As WorkItem
        Private ReadOnly _workspaces As New Dictionary(Of String, IWorkspace)

        Friend Sub New(ByVal owner As WorkItem)
            _owner = owner
        End Sub

        Public Sub Add(ByVal workspace As IWorkspace, ByVal name As String)
            _workspaces(name) = workspace
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As IWorkspace
            Get
                Dim owner As WorkItem = _owner
                Dim workspace As IWorkspace = Nothing
                Do While owner IsNot Nothing
                    If owner.Workspaces._workspaces.TryGetValue(name, workspace) Then Return workspace
                    owner = owner.Parent
                Loop
                Return Nothing
            End Get
        End Property
    End Class

    Public MustInherit Class ModuleInit
        Public Overridable Sub Load()
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Parameter Or AttributeTargets.Property)> _
    Public NotInheritable Class ServiceDependencyAttribute
        Inherits Attribute
    End Class

End Namespace
