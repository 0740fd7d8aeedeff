Imports System.Globalization
Imports System.Threading

' Mono's WinForms does not bear two threads running forms at once: a modal box on one thread
' stops answering its timer (MsgBoxTests hangs), and fontconfig aborts the run now and then. The
' tests of this assembly therefore run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>What the 011 tests share: the French culture the controls were written for, and the
''' closing of the message boxes a control shows while it refuses an input.</summary>
Friend Module ControlsTestKit

    ''' <summary>Runs p_Action under fr-FR and puts the thread's culture back afterwards.</summary>
    Friend Sub EnFrancais(ByVal p_Action As Action)
        Dim lCulture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            p_Action()
        Finally
            Thread.CurrentThread.CurrentCulture = lCulture
        End Try
    End Sub

    ''' <summary>Runs p_Action and closes each message box it opens; returns their captions.</summary>
    Friend Function MessagesFermes(ByVal p_Action As Action) As List(Of String)
        Dim lTitres As New List(Of String)
        Dim lTimer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler lTimer.Tick, Sub()
                                    For Each lForm In Application.OpenForms.Cast(Of Form).ToList()
                                        If lForm.GetType().Name = "MessageBoxForm" Then
                                            lTitres.Add(lForm.Text)
                                            lForm.Close()
                                        End If
                                    Next
                                End Sub
        lTimer.Start()
        Try
            p_Action()
        Finally
            lTimer.Stop()
            lTimer.Dispose()
        End Try
        Return lTitres
    End Function

End Module
