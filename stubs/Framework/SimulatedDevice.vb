' Stand-in for a connected HART device, which can't be had here. It prints every write and
' completes it later on the UI thread; it holds no device data. See README.md.
Namespace IKS.DTM.PrivateFunctions

    Public Class CSimulatedHARTDevice
        Implements ICommunication

        Public Event ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Implements ICommunication.ErrorAsyncEvent
        Public Event ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Implements ICommunication.ReadAsyncEvent
        Public Event WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Implements ICommunication.WriteAsyncEvent

        Private ReadOnly m_Pending As New Queue(Of CItemEventArgs)
        Private WithEvents m_Timer As New Timer With {.Interval = 200}

        Public Sub openConnection(ByVal a_type As TValidateType) Implements ICommunication.openConnection
            Console.WriteLine("device: open connection ({0})", a_type)
        End Sub

        Public Sub writeAsync(ByVal a_item As String, ByVal a_value As String) Implements ICommunication.writeAsync
            Console.WriteLine("device: write {0} = {1}", a_item, a_value)
            m_Pending.Enqueue(New CItemEventArgs(a_item))
            m_Timer.Start()
        End Sub

        Public Sub abortAllAsync() Implements ICommunication.abortAllAsync
            m_Pending.Clear()
        End Sub

        Public Sub closeConnection() Implements ICommunication.closeConnection
            Console.WriteLine("device: close connection")
        End Sub

        ''' <summary>Completes the writes made before this tick; writes made by the handlers wait for the next.</summary>
        Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
            For i As Integer = 1 To m_Pending.Count
                If m_Pending.Count = 0 Then Exit For
                Dim args As CItemEventArgs = m_Pending.Dequeue()
                If args.Item = "" Then
                    RaiseEvent ErrorAsyncEvent(args)
                Else
                    RaiseEvent WriteAsyncEvent(args)
                End If
            Next
            If m_Pending.Count = 0 Then m_Timer.Stop()
        End Sub

        Private Class CItemEventArgs
            Implements ICommunicationItemEventArgs

            Private ReadOnly m_Item As String

            Public Sub New(ByVal a_item As String)
                m_Item = a_item
            End Sub

            Public ReadOnly Property Item() As String Implements ICommunicationItemEventArgs.Item
                Get
                    Return m_Item
                End Get
            End Property

            ''' <summary>0 is success; 2 is HART's "invalid selection", given for a write with no item.</summary>
            Public ReadOnly Property ResponseCode() As Byte() Implements ICommunicationItemEventArgs.ResponseCode
                Get
                    Return New Byte() {CByte(If(m_Item = "", 2, 0))}
                End Get
            End Property

            Public ReadOnly Property ResponseCodeText() As String Implements ICommunicationItemEventArgs.ResponseCodeText
                Get
                    Return If(m_Item = "", "Invalid selection", "Success")
                End Get
            End Property

            Public ReadOnly Property ResponseCodeClass() As Integer Implements ICommunicationItemEventArgs.ResponseCodeClass
                Get
                    Return If(m_Item = "", 1, 0)
                End Get
            End Property
        End Class
    End Class

End Namespace
