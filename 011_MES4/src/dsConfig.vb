''' <summary>
''' Settings of Configuration\Config.xml: one Config row (start options, servers, start layout,
''' database) and one ConfigONo row (order number range).
''' </summary>
Public Class dsConfig
    Inherits DataSet

    ''' <summary>
    ''' In a new row, every column without a default is DBNull. Only StartWindows and dbPath default
    ''' to an empty string.
    ''' </summary>
    Public Sub New()
        DataSetName = "dsConfig"
        Dim Config As New DataTable("Config")
        Config.Columns.Add("CommunicateOnStart", GetType(Boolean))
        Config.Columns.Add("GenOrdersActive", GetType(Boolean))
        Config.Columns.Add("DeleteOrderFin", GetType(Boolean))
        Config.Columns.Add("DeleteOrders", GetType(Boolean))
        Config.Columns.Add("RefreshTime", GetType(Integer))
        Config.Columns.Add("User", GetType(Integer))
        Config.Columns.Add("Logfile", GetType(Boolean))
        ' Clients1/Port1 and Clients2/Port2 form two pairs, each a client count with a port
        ' number.
        Config.Columns.Add("Clients1", GetType(Integer))
        Config.Columns.Add("Port1", GetType(Integer))
        Config.Columns.Add("Clients2", GetType(Integer))
        Config.Columns.Add("Port2", GetType(Integer))
        Config.Columns.Add("StartWindows", GetType(String)).DefaultValue = ""
        Config.Columns.Add("dbPath", GetType(String)).DefaultValue = ""
        Config.Columns.Add("RepairDatabase", GetType(Boolean))
        Tables.Add(Config)

        ' Holds the order number range: the next number, its bounds and the step. Nothing here
        ' keeps nextONo between minONo and maxONo.
        Dim ConfigONo As New DataTable("ConfigONo")
        ConfigONo.Columns.Add("nextONo", GetType(Integer))
        ConfigONo.Columns.Add("minONo", GetType(Integer))
        ConfigONo.Columns.Add("maxONo", GetType(Integer))
        ConfigONo.Columns.Add("step", GetType(Integer))
        Tables.Add(ConfigONo)
    End Sub
End Class
