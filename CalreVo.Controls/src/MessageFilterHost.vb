''' <summary>
''' Registers a COM message filter for the calling thread through CoRegisterMessageFilter, so that
''' calls a busy COM server rejects are retried after a delay instead of failing at once. Register
''' and Unregister toggle the shared m_bInitialized flag, which keeps either call from running
''' twice. COM calls RetryRejectedCall on each rejection, and it counts attempts in shared fields.
''' While the count is below MaxRetries it returns RetryDelay in milliseconds, and after that it
''' returns -1 to cancel the call. Incoming calls are always accepted and pending messages get
''' default processing.
''' </summary>
Public Class MessageFilterHost
    Implements IComMessageFilter

    Const SERVERCALL_ISHANDLED As Integer = &H0
    Const PENDINGMSG_WAITDEFPROCESS As Integer = &H2
    Const SERVERCALL_RETRYLATER As Integer = &H2
    ''' <summary>
    ''' True only after a successful registration, so a failed Register can be tried again later.
    ''' </summary>
    Private Shared m_bInitialized As Boolean
    Private Shared m_dnRetryCount As Integer
    Private Shared m_dnRetryCountMax As Integer
    Private Shared m_dnRetryDelayMs As Integer
    ''' <summary>
    ''' Tick count seen at the previous rejection, and a smaller value marks the start of a
    ''' different rejected call.
    ''' </summary>
    Private Shared m_dnLastTickCount As Integer

    Private Declare Function CoRegisterMessageFilter Lib "Ole32.dll" Alias "CoRegisterMessageFilter" (ByVal filter As IComMessageFilter, ByRef oldFilter As IComMessageFilter) As Integer

    Public Const RejectedCallCode As Integer = &H80010001

    ''' <summary>
    ''' With these defaults a server that stays busy is retried 10 times at 500 ms, about 5 seconds
    ''' in total, before the call is cancelled.
    ''' </summary>
    Shared Sub New()
        m_bInitialized = False
        m_dnRetryCount = 0
        m_dnRetryDelayMs = 500
        m_dnRetryCountMax = 10
    End Sub

    Public Shared Property MaxRetries() As Integer
        Get
            Return m_dnRetryCountMax
        End Get
        Set(value As Integer)
            m_dnRetryCountMax = value
        End Set
    End Property

    Public Shared Property RetryDelay() As Integer
        Get
            Return m_dnRetryDelayMs
        End Get
        Set(value As Integer)
            m_dnRetryDelayMs = value
        End Set
    End Property

    Public Shared Sub Register()
        If Not m_bInitialized Then
            Try
                Dim newFilter As New MessageFilterHost
                Dim oldFilter As IComMessageFilter = Nothing

                ' A negative HRESULT means registration failed and the flag stays False.
                If CoRegisterMessageFilter(newFilter, oldFilter) >= 0 Then
                    m_bInitialized = True
                End If
                ' The counter is also reset when a new call is rejected, so MaxRetries limits
                ' retries per call.
                m_dnRetryCount = 0
                m_dnLastTickCount = 0
            Catch
            End Try
        End If
    End Sub

    Public Shared Sub Unregister()
        If m_bInitialized Then
            Try
                Dim oldFilter As IComMessageFilter = Nothing

                ' Passing Nothing removes the filter from the thread.
                CoRegisterMessageFilter(Nothing, oldFilter)

                m_bInitialized = False
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Accepts every incoming call without inspecting it.
    ''' </summary>
    Public Function HandleInComingCall(dwCallType As Integer, htaskCaller As IntPtr, dwTickCount As Integer, lpInterfaceInfo As IntPtr) As Integer Implements IComMessageFilter.HandleInComingCall
        Return SERVERCALL_ISHANDLED
    End Function

    Public Function RetryRejectedCall(htaskCallee As IntPtr, dwTickCount As Integer, dwRejectType As Integer) As Integer Implements IComMessageFilter.RetryRejectedCall
        ' COM passes the milliseconds elapsed since the call was first rejected, so the value only
        ' grows while one call is retried; for example 500 then 1000, then 0 for the next call,
        ' which resets the count.
        If dwTickCount < m_dnLastTickCount Then
            m_dnRetryCount = 0
        End If
        m_dnLastTickCount = dwTickCount
        ' Only a retry-later rejection is retried, and any other reject type cancels at once.
        If dwRejectType = SERVERCALL_RETRYLATER Then
            ' With MaxRetries 10, rejections 1 to 10 return the delay, and the 11th returns -1 and
            ' clears the counters so the next call starts fresh.
            If m_dnRetryCount < m_dnRetryCountMax Then
                m_dnRetryCount = m_dnRetryCount + 1
                Return m_dnRetryDelayMs
            Else
                m_dnRetryCount = 0
                m_dnLastTickCount = 0
                Return -1
            End If
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Lets the default processing handle messages that arrive while the outgoing call waits.
    ''' </summary>
    Public Function MessagePending(htaskCallee As IntPtr, dwTickCount As Integer, dwPendingType As Integer) As Integer Implements IComMessageFilter.MessagePending
        Return PENDINGMSG_WAITDEFPROCESS
    End Function

End Class
