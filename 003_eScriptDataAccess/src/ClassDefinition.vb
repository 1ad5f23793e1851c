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
