Imports System.Runtime.InteropServices

''' <summary>The COM IMessageFilter interface, as registered by MessageFilterHost.</summary>
<ComImport(), Guid("00000016-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Friend Interface IComMessageFilter
    ''' <summary>
    ''' PreserveSig hands each Integer result back to COM as it is instead of turning it into an
    ''' exception, and the order of these three methods sets the COM vtable layout, so it must not
    ''' change.
    ''' </summary>
    <PreserveSig()> Function HandleInComingCall(dwCallType As Integer, htaskCaller As IntPtr, dwTickCount As Integer, lpInterfaceInfo As IntPtr) As Integer
    <PreserveSig()> Function RetryRejectedCall(htaskCallee As IntPtr, dwTickCount As Integer, dwRejectType As Integer) As Integer
    <PreserveSig()> Function MessagePending(htaskCallee As IntPtr, dwTickCount As Integer, dwPendingType As Integer) As Integer
End Interface
