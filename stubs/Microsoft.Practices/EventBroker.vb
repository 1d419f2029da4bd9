' Stand-in for the Composite UI Application Block's event broker
' (Microsoft.Practices.CompositeUI.EventBroker), which no registry serves.
Imports System.Threading

Namespace Microsoft.Practices.CompositeUI.EventBroker

    Public Enum ThreadOption
        Publisher
        UserInterface
    End Enum

    Public Enum PublicationScope
        [Global]
    End Enum

    <AttributeUsage(AttributeTargets.Event, AllowMultiple:=True)> _
    Public NotInheritable Class EventPublicationAttribute
        Inherits Attribute

        Public Sub New(ByVal topic As String, ByVal scope As PublicationScope)
            Me.Topic = topic
        End Sub

        Public ReadOnly Property Topic() As String
    End Class

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)> _
    Public NotInheritable Class EventSubscriptionAttribute
        Inherits Attribute

        Public Sub New(ByVal topic As String)
            Me.Topic = topic
        End Sub

        Public ReadOnly Property Topic() As String
        Public Property Thread() As ThreadOption
    End Class

    ''' <summary>
    ''' One topic: firing it from any publication calls every subscriber with (sender, e).
    ''' </summary>
    Friend Class EventTopic
        Private ReadOnly _publications As New List(Of (Owner As Object, Info As EventInfo, Handler As [Delegate]))
        Private ReadOnly _subscriptions As New List(Of (Owner As Object, Method As MethodInfo, OnUserInterface As Boolean, Context As SynchronizationContext, Thread As Thread))

        Public Sub AddPublication(ByVal owner As Object, ByVal info As EventInfo)
            Dim handler As [Delegate] = [Delegate].CreateDelegate(info.EventHandlerType, Me, GetType(EventTopic).GetMethod("Fire"))
            info.AddEventHandler(owner, handler)
            _publications.Add((owner, info, handler))
        End Sub

        Public Sub AddSubscription(ByVal owner As Object, ByVal method As MethodInfo, ByVal threading As ThreadOption)
            _subscriptions.Add((owner, method, threading = ThreadOption.UserInterface, SynchronizationContext.Current, Thread.CurrentThread))
        End Sub

        Public Sub Remove(ByVal owner As Object)
            For Each publication In _publications.Where(Function(p) p.Owner Is owner).ToList()
                publication.Info.RemoveEventHandler(owner, publication.Handler)
                _publications.Remove(publication)
            Next
            _subscriptions.RemoveAll(Function(s) s.Owner Is owner)
        End Sub

        Public Sub Fire(ByVal sender As Object, ByVal e As System.EventArgs)
            For Each subscription In _subscriptions.ToList()
                If Not _subscriptions.Contains(subscription) Then Continue For
                ' A subscriber that throws ends the loop here with a TargetInvocationException, so
                ' later subscribers are not called. CAB calls every subscriber and then throws one
                ' EventTopicException holding all the failures.
                Dim deliver As SendOrPostCallback = Sub(state) subscription.Method.Invoke(subscription.Owner, {sender, e})
                If subscription.OnUserInterface AndAlso subscription.Context IsNot Nothing AndAlso subscription.Thread IsNot Thread.CurrentThread Then
                    subscription.Context.Send(deliver, Nothing)
                Else
                    deliver(Nothing)
                End If
            Next
        End Sub
    End Class

End Namespace
