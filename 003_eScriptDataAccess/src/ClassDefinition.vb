''' <summary>
''' With this attribute, serialization writes public fields by name, so renaming a field changes
''' the serialized form.
''' </summary>
<Serializable()> _
Public Class QueryAnswer
    Public JsonContent As String
    Public InfoMessage As String
    Public ErrorCode As String
    Public ErrorMessage As String

    ''' <summary>
    ''' Neither constructor sets InfoMessage, so it stays Nothing until assigned.
    ''' </summary>
    Public Sub New()
        Me.JsonContent = String.Empty
        Me.ErrorCode = String.Empty
        Me.ErrorMessage = String.Empty
    End Sub

    ''' <summary>
    ''' Arguments are stored as given, so a Nothing passed here stays Nothing.
    ''' </summary>
    Public Sub New(ByVal Me_JsonContent As String, ByVal Me_ErrorCode As String, ByVal Me_ErrorMessage As String)
        Me.JsonContent = Me_JsonContent
        Me.ErrorCode = Me_ErrorCode
        Me.ErrorMessage = Me_ErrorMessage
    End Sub
End Class

<Serializable()> _
Public Class TableDescription
    Public TABLE_NAME As String
    Public TABLE_DESCRIPTION As String

    Public Sub New()
        Me.TABLE_NAME = String.Empty
        Me.TABLE_DESCRIPTION = String.Empty
    End Sub

    Public Sub New(ByVal Me_TABLE_NAME As String, ByVal Me_TABLE_DESCRIPTION As String)
        Me.TABLE_NAME = Me_TABLE_NAME
        Me.TABLE_DESCRIPTION = Me_TABLE_DESCRIPTION
    End Sub
End Class

<Serializable()> _
Public Class eCOLUMN
    Public ColumnAction As String
    Public ColumnName As String
    Public ColumnType As String
    Public ColumnSize As String
    Public ColumnNullable As String
    Public ColumnDefault As String

    ''' <summary>
    ''' A new column defaults to a nullable VARCHAR with empty size and default; every field,
    ''' size included, is text.
    ''' </summary>
    Public Sub New()
        Me.ColumnAction = String.Empty
        Me.ColumnName = String.Empty
        Me.ColumnType = "VARCHAR"
        Me.ColumnSize = String.Empty
        Me.ColumnNullable = "YES"
        Me.ColumnDefault = String.Empty
    End Sub

    Public Sub New(ByVal Me_ColumnAction As String, ByVal Me_ColumnName As String, ByVal Me_ColumnType As String, ByVal Me_ColumnSize As String, ByVal Me_ColumnNullable As String, ByVal Me_ColumnDefault As String)
        Me.ColumnAction = Me_ColumnAction
        Me.ColumnName = Me_ColumnName
        Me.ColumnType = Me_ColumnType
        Me.ColumnSize = Me_ColumnSize
        Me.ColumnNullable = Me_ColumnNullable
        Me.ColumnDefault = Me_ColumnDefault
    End Sub
End Class

''' <summary>
''' One record request from the host: the table and its key, the SQL to read or update the record,
''' the SQL to insert it when the key is empty or matches nothing, and the record's columns.
''' </summary>
<Serializable()> _
Public Class CX_REQUEST
    Public Table As String
    Public PK As String
    Public PK_value As String
    Public Request As String
    Public InsertRequest As String
    Public DB_Columns As List(Of COLUMN_DESCRI)

    Public Sub New()
        Me.Table = String.Empty
        Me.PK = String.Empty
        Me.PK_value = String.Empty
        Me.Request = String.Empty
        Me.InsertRequest = String.Empty
        Me.DB_Columns = New List(Of COLUMN_DESCRI)
    End Sub
End Class

<Serializable()> _
Public Class COLUMN_DESCRI
    Public ColumnName As String
    Public ColumnValue As String

    Public Sub New()
        Me.ColumnName = String.Empty
        Me.ColumnValue = String.Empty
    End Sub

    Public Sub New(ByVal Me_ColumnName As String, ByVal Me_ColumnValue As String)
        Me.ColumnName = Me_ColumnName
        Me.ColumnValue = Me_ColumnValue
    End Sub
End Class

''' <summary>
''' One column of a CSV import: the table column, the file's column name and its position.
''' </summary>
<Serializable()> _
Public Class MATCHING
    Public COLDATA As String
    Public COLFILE As String
    Public COLFILEPOS As Integer
End Class

''' <summary>
''' A column as a REST describe call returns it.
''' </summary>
<Serializable()> _
Public Class ColumnDescription
    Public ColumnName As String
    Public DefaultValue As String
    Public IsNullable As String
    Public DataType As String
    Public MaxLength As String
End Class
