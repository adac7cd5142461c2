Imports System.Windows.Forms


Module Module1

    ''' <summary>
    ''' Waits roughly dblSecs seconds by polling the clock, pumping messages with DoEvents so the
    ''' form stays responsive.
    ''' </summary>
    Public Sub DeLay(ByVal dblSecs As Double)
        Const OneSec As Double = 1.0# / (60.0# * 60.0# * 24.0#)
        Dim dblWaitTil As Date
        Now.AddSeconds(OneSec)
        dblWaitTil = Now.AddSeconds(OneSec).AddSeconds(dblSecs)
        Do Until Now > dblWaitTil
            Application.DoEvents()
        Loop
    End Sub

End Module
