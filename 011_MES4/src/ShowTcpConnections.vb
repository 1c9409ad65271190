''' <summary>
''' Shows two grids, each listing a list's entries with their position: dgvTcpMessages shows
''' TcpIp.arrVerbindungenTcp and dgvTcpStates shows TcpIpServerStates.arrVerbindungenTcp. Load
''' creates the columns and one row per entry present at that moment; each Timer1 tick then rewrites
''' the cell values of those rows in place, without adding rows.
''' </summary>
Public Class ShowTcpConnections

    Private Sub ShowTcpConnections_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load


        ' The code below reaches the columns by position, so the order of these Add calls decides
        ' that cell 0 holds the number and cell 1 the address.
        dgvTcpMessages.Columns.Add("SpNo", "Nummer")
        dgvTcpMessages.Columns(0).Width = 50
        dgvTcpMessages.Columns.Add("SpIp", "Adresse")
        dgvTcpMessages.Columns(1).Width = 200

        For intZaehler As Integer = 0 To TcpIp.arrVerbindungenTcp.Count - 1
            ' Each Rows.Add appends a row whose index equals intZaehler, so Rows(intZaehler) is
            ' the row just added; with two entries, rows 0 and 1 get numbers 0 and 1.
            dgvTcpMessages.Rows.Add()
            dgvTcpMessages.Rows(intZaehler).Cells(0).Value = intZaehler
            dgvTcpMessages.Rows(intZaehler).Cells(1).Value = TcpIp.arrVerbindungenTcp(intZaehler)

        Next

        dgvTcpStates.Columns.Add("SpNo", "Nummer")
        dgvTcpStates.Columns(0).Width = 50
        dgvTcpStates.Columns.Add("SpIp", "Adresse")
        dgvTcpStates.Columns(1).Width = 200

        For intZaehler As Integer = 0 To TcpIpServerStates.arrVerbindungenTcp.Count - 1
            dgvTcpStates.Rows.Add()
            dgvTcpStates.Rows(intZaehler).Cells(0).Value = intZaehler
            dgvTcpStates.Rows(intZaehler).Cells(1).Value = TcpIpServerStates.arrVerbindungenTcp(intZaehler)

        Next


    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick

        ' Overwrites existing rows only; the row count stays as it was set in Load.
        For intZaehler As Integer = 0 To TcpIp.arrVerbindungenTcp.Count - 1

            dgvTcpMessages.Rows(intZaehler).Cells(0).Value = intZaehler
            dgvTcpMessages.Rows(intZaehler).Cells(1).Value = TcpIp.arrVerbindungenTcp(intZaehler)

        Next

        For intZaehler As Integer = 0 To TcpIpServerStates.arrVerbindungenTcp.Count - 1
            dgvTcpStates.Rows(intZaehler).Cells(0).Value = intZaehler
            dgvTcpStates.Rows(intZaehler).Cells(1).Value = TcpIpServerStates.arrVerbindungenTcp(intZaehler)

        Next

    End Sub


End Class
