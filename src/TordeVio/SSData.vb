Namespace Global.TordeVio

    Public Class SSData

        Public Const STAFF_SETUP_LINES_TABLE As String = "StaffSetupLines"
        Public Const STAFF_SETUP_LINES_FROM_SETUP As String = "FromSetup"
        Public Const STAFF_SETUP_LINES_TO_SETUP As String = "ToSetup"

        'Reads the rows of table tableName, as DataTable.WriteXml writes them, into table.
        Public Sub ReadTableFromXMLFile(ByVal table As DataTable, ByVal fileName As String, ByVal tableName As String)
            Dim xmlData As New DataSet
            xmlData.ReadXml(fileName)
            table.Merge(xmlData.Tables(tableName))
        End Sub

    End Class

End Namespace
