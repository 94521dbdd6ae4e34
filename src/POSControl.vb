Namespace POSMySQL.POSControl

    Public Class CDBUtil
        '   ====================================================================
        '   Open the connection to the database named in Web.config
        '   ====================================================================
        Public Function EstablishConnection() As MySqlConnection
            Dim objCnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("POSConnection").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function
    End Class

    Public Class FormatClass
    End Class

    Public Class UtilityFunction
        '   No line of the project reads a format setting, so there is nothing to set here
        Public Sub FormatParam(ByVal formatObject As FormatClass, ByVal langID As Integer, ByVal objCnn As MySqlConnection)
        End Sub
    End Class

End Namespace
