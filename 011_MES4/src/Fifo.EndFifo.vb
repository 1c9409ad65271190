Partial Public Class Fifo

#Region "endFiFo"
    'End FiFo
    'Description: End FiFo

    Public Sub endFiFo()

        bRunFiFo = False
        ' Blocks the caller until bFiFoHandling is False, with no timeout.
        Do While (bFiFoHandling)
            System.Threading.Thread.Sleep(1)
        Loop
    End Sub
#End Region

End Class
