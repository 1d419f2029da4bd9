Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.SmartParts

Namespace TALMEBEX.Infrastructure.Interface

    ''' <summary>
    ''' Base of a module's controller: it runs in its own work item and shows views in workspaces.
    ''' </summary>
    Public Class WorkItemController
        <ServiceDependency()> _
        Public Property WorkItem() As WorkItem

        Public Overridable Sub Run()
        End Sub

        Public Function ShowViewInWorkspace(Of TView)(ByVal workspaceName As String) As TView
            Dim view As TView = WorkItem.SmartParts.AddNew(Of TView)()
            WorkItem.Workspaces(workspaceName).Show(view)
            Return view
        End Function
    End Class

    ''' <summary>
    ''' A work item with its controller built in it when first asked for.
    ''' </summary>
    Public Class ControlledWorkItem(Of TController)
        Inherits WorkItem

        Private _controller As TController

        Public ReadOnly Property Controller() As TController
            Get
                If _controller Is Nothing Then _controller = Items.AddNew(Of TController)()
                Return _controller
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Base of a view's presenter. While its view is open the shell shows the view's header text
    ''' as the system message.
    ''' </summary>
    Public Class Presenter(Of TView)
        Implements IDisposable

        <ServiceDependency()> _
        Public Property WorkItem() As WorkItem

        Public Property View() As TView

        <EventPublication("SystemMessage", PublicationScope.Global)> _
        Public Event SystemMessage As EventHandler(Of EventArgs(Of String))

        Public Overridable Sub OnViewReady()
        End Sub

        Public Sub CloseView()
            Dim viewControl As System.Windows.Forms.Control = TryCast(View, System.Windows.Forms.Control)
            If viewControl IsNot Nothing AndAlso TypeOf viewControl.Parent Is IWorkspace Then
                DirectCast(viewControl.Parent, IWorkspace).Close(View)
            End If
        End Sub

        Protected Sub ShowSystemMessage()
            Dim form As Layout.BaseClass_Form = TryCast(View, Layout.BaseClass_Form)
            RaiseEvent SystemMessage(Me, New EventArgs(Of String)(If(form Is Nothing, String.Empty, form.HeaderText)))
        End Sub

        Protected Sub RemoveSystemMessage()
            RaiseEvent SystemMessage(Me, New EventArgs(Of String)(String.Empty))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            WorkItem.Items.Remove(Me)
        End Sub
    End Class

    Public Class EventArgs(Of T)
        Inherits System.EventArgs

        Public Sub New(ByVal data As T)
            Me.Data = data
        End Sub

        Public ReadOnly Property Data() As T
    End Class

    Public Interface IUnitAccess
        ReadOnly Property CanAccess() As Boolean
    End Interface

End Namespace

Namespace TALMEBEX.Infrastructure.Interface.Constants

    ''' <summary>
    ''' Names shared by the modules; each module derives its own constants from these.
    ''' </summary>
    Public Class WorkspaceNames
    End Class

    Public Class CommandNames
    End Class

    Public Class UIExtensionSiteNames
    End Class

    Public Class EventTopicNames
    End Class

End Namespace

Namespace TALMEBEX.Infrastructure.Interface.Services

    Public Interface IEntityTranslatorService
        Sub RegisterEntityTranslator(ByVal translator As IEntityTranslator)
        Function Translate(Of T)(ByVal source As Object) As T
    End Interface

    Public Interface IEntityTranslator
        Function CanTranslate(ByVal targetType As Type, ByVal sourceType As Type) As Boolean
        Function Translate(ByVal service As IEntityTranslatorService, ByVal targetType As Type, ByVal source As Object) As Object
    End Interface

End Namespace

Namespace TALMEBEX.Infrastructure.Interface.BusinessEntities

    Public Class ClientList(Of T)
        Inherits List(Of T)

        Public Sub New()
        End Sub

        Public Sub New(ByVal items As IEnumerable(Of T))
            MyBase.New(items)
        End Sub
    End Class

    ''' <summary>
    ''' Base of the screen entities: change flags and the values as loaded, by property name.
    ''' </summary>
    Public Class BusinessEntity
        Public Property isNew() As Boolean
        Public Property isChanged() As Boolean
        Public Property OriginalValues() As New Hashtable
    End Class

End Namespace
