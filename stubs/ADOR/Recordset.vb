' Stand-in for ADO's COM recordset (ADOR.Recordset), which can't be had here: a recordset held in
' memory, with only the members the code and the example use. As in ADO, fields are appended before
' Open, AddNew starts a record whose field values are set, and Update keeps it.
Public Enum DataTypeEnum
    adVarWChar = 202
End Enum

Public Class Recordset
    Public ReadOnly Fields As Fields
    Friend Records As New List(Of Object())
    Friend Position As Integer
    Friend NewRecord As Object()

    Public Sub New()
        Fields = New Fields(Me)
    End Sub

    Public Sub Open()
        Records.Clear()
        Position = 0
    End Sub

    Public Sub AddNew()
        NewRecord = New Object(Fields.Count - 1) {}
    End Sub

    Public Sub Update()
        Records.Add(NewRecord)
        Position = Records.Count - 1
        NewRecord = Nothing
    End Sub

    Public Sub MoveFirst()
        Position = 0
    End Sub

    Public Sub MoveNext()
        Position += 1
    End Sub

    Public ReadOnly Property EOF As Boolean
        Get
            Return Position >= Records.Count
        End Get
    End Property

    Public ReadOnly Property RecordCount As Integer
        Get
            Return Records.Count
        End Get
    End Property

    Friend Function CurrentRecord() As Object()
        Return If(NewRecord, Records(Position))
    End Function
End Class

Public Class Fields
    Private ReadOnly owner As Recordset
    Private ReadOnly list As New List(Of Field)

    Friend Sub New(recordset As Recordset)
        owner = recordset
    End Sub

    ' Type and DefinedSize are taken as ADO takes them; values are kept as given.
    Public Sub Append(Name As String, Type As DataTypeEnum, Optional DefinedSize As Integer = 0)
        list.Add(New Field(owner, Name, list.Count))
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return list.Count
        End Get
    End Property

    ' By position or by name, as in ADO.
    Default Public ReadOnly Property Item(Index As Object) As Field
        Get
            If TypeOf Index Is String Then Return list.Find(Function(f) String.Equals(f.Name, Index, StringComparison.OrdinalIgnoreCase))
            Return list(CInt(Index))
        End Get
    End Property
End Class

Public Class Field
    Private ReadOnly owner As Recordset
    Private ReadOnly index As Integer
    Public ReadOnly Name As String

    Friend Sub New(recordset As Recordset, fieldName As String, position As Integer)
        owner = recordset
        Name = fieldName
        index = position
    End Sub

    Public Property Value As Object
        Get
            Return owner.CurrentRecord()(index)
        End Get
        Set(v As Object)
            owner.CurrentRecord()(index) = v
        End Set
    End Property
End Class
