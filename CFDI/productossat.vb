Imports System.IO
''' <summary>
''' Searches the SAT product and service keys (c_ClaveProdServ) shipped in catalogos\ beside this
''' assembly, one "key|description" a line.
''' </summary>
Public Class productossat
    ''' <summary>
    ''' A key matches when it starts with ToSearch, or its description holds ToSearch in any case.
    ''' </summary>
    Public Function SearchProductAsDataTable(ByVal ToSearch As String) As DataTable
        Dim dt As New DataTable("c_ClaveProdServ")
        dt.Columns.Add("Clave")
        dt.Columns.Add("Descripcion")
        Dim archivo As String = Path.Combine(Path.GetDirectoryName(New Uri(GetType(productossat).Assembly.CodeBase).LocalPath), "catalogos", "c_ClaveProdServ.txt")
        For Each linea As String In File.ReadAllLines(archivo, System.Text.Encoding.UTF8)
            Dim campos() As String = linea.Split("|"c)
            If campos(0).StartsWith(ToSearch) Or campos(1).IndexOf(ToSearch, StringComparison.OrdinalIgnoreCase) >= 0 Then
                dt.Rows.Add(campos(0), campos(1))
            End If
        Next
        Return dt
    End Function
    Public Function SearchProductAsRecordSet(ByVal ToSearch As String) As ADOR.Recordset
        Return ConvertToRecordset(SearchProductAsDataTable(ToSearch))
    End Function
    ''' <summary>
    ''' Each column becomes a text field of the same name, each row a record; the recordset is left
    ''' on its first record.
    ''' </summary>
    Public Function ConvertToRecordset(ByVal dt As DataTable) As ADOR.Recordset
        Dim rs As New ADOR.Recordset
        For Each columna As DataColumn In dt.Columns
            rs.Fields.Append(columna.ColumnName, ADOR.DataTypeEnum.adVarWChar, 255)
        Next
        rs.Open()
        For Each fila As DataRow In dt.Rows
            rs.AddNew()
            For i As Integer = 0 To dt.Columns.Count - 1
                rs.Fields(i).Value = fila(i).ToString()
            Next
            rs.Update()
        Next
        rs.MoveFirst()
        Return rs
    End Function
End Class
