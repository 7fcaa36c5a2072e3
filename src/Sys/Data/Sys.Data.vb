' Adds typed, read-only cell readers to a DataTable. A cell is picked by row index and by column
' index or name, its ToString text is parsed to Decimal or Int32, and any text that fails to parse
' reads as zero. CellDec is the default property, so table(r, c) returns a Decimal.
Namespace Sys.Data
Public Class DataTable_Cust
    Inherits System.Data.DataTable

    'Def--Constructor
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal tableName As String)
        MyBase.New(tableName)
    End Sub
    Public Sub New(ByVal tableName As String, ByVal tableNamespace As String)
        MyBase.New(tableName, tableNamespace)
    End Sub

    '=================================================================================
    'str Type: Decimal Value
    '=================================================================================
    'Def--Property RowIndex:NO - ColumnIndex:NO
    Default Public Overloads ReadOnly Property CellDec(ByVal rowIndex As Int32, ByVal columnIndex As Int32) As Decimal
        Get
            Dim n As Decimal
            ' A DBNull cell's ToString text is empty, so it fails TryParse and reads as 0. A row
            ' index out of range throws instead of giving 0.
            If Decimal.TryParse(Rows(rowIndex).Item(columnIndex).ToString, n) = True Then
                Return n
            Else
                ' This zero cannot be told apart from a cell that really holds 0.
                Return Decimal.Zero
            End If
        End Get
    End Property
    'Def--Property RowIndex:NO - ColumnIndex:YES
    Default Public Overloads ReadOnly Property CellDec(ByVal rowIndex As Int32, ByVal columnName As String) As Decimal
        Get
            Dim n As Decimal
            If Decimal.TryParse(Rows(rowIndex).Item(columnName).ToString, n) = True Then
                Return n
            Else
                Return Decimal.Zero
            End If
        End Get
    End Property


    '=================================================================================
    'str Type: Integer Value
    '=================================================================================
    'Def--Property RowIndex:NO - ColumnIndex:NO
    Public Overloads ReadOnly Property CellInt(ByVal rowIndex As Int32, ByVal columnIndex As Int32) As Int32
        Get
            Dim n As Int32
            ' Integer parsing rejects decimal points, so the text "3.7" gives 0 here while CellDec
            ' gives 3.7. Text beyond the Int32 range also gives 0.
            If Int32.TryParse(Rows(rowIndex).Item(columnIndex).ToString, n) = True Then
                Return n
            Else
                Return 0
            End If
        End Get
    End Property
    'Def--Property RowIndex:NO - ColumnIndex:YES
    Public Overloads ReadOnly Property CellInt(ByVal rowIndex As Int32, ByVal columnName As String) As Int32
        Get
            Dim n As Int32
            ' An unknown column name makes Item throw rather than return 0.
            If Int32.TryParse(Rows(rowIndex).Item(columnName).ToString, n) = True Then
                Return n
            Else
                Return 0
            End If
        End Get
    End Property
End Class
End Namespace
