Namespace GaltaRio.Lib.DI_LibExcel

    ''' <summary>
    ''' Frees memory after heavy Office work.
    ''' </summary>
    Public Class MemoryManagement

        ''' <summary>
        ''' Collects released objects, runs their finalizers (which release Office objects) and
        ''' collects again.
        ''' </summary>
        Public Shared Sub FlushMemory()
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
        End Sub

    End Class

End Namespace
