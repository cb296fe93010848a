' Stand-in for Microsoft Excel's automation object "Excel.Application", which the program creates late bound
' with CreateObject. It reads .xlsx and .xls workbooks into memory through ExcelDataReader; nothing is written.
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices
Imports ExcelDataReader

Namespace Excel

    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application
        Private ReadOnly books As Workbooks

        Public Sub New()
            books = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return books
            End Get
        End Property

        ''' <summary>The sheets of the active (last opened or added) workbook.</summary>
        Public ReadOnly Property Sheets As Sheets
            Get
                Return books(books.Count).Sheets
            End Get
        End Property

        ''' <summary>
        ''' Only stored: no window opens, whereas setting Visible in Excel shows the application
        ''' window.
        ''' </summary>
        Public Property Visible As Boolean
        Public Property UserControl As Boolean

        Public ReadOnly Property Version As String
            Get
                ' Always "16.0" here; Excel reports the version that is installed.
                Return "16.0"
            End Get
        End Property

        Public Sub Quit()
            books.Clear()
        End Sub
    End Class

    <ComVisible(True)>
    Public Class Workbooks
        Private ReadOnly app As Application
        Private ReadOnly list As New List(Of Workbook)

        Friend Sub New(app As Application)
            Me.app = app
        End Sub

        ''' <summary>1-based.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Workbook
            Get
                ' Only a number works here, because CInt on a workbook name throws; Excel also
                ' accepts the name.
                Return list(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        ''' <summary>Reads every sheet of an .xlsx or .xls file; a Windows path with '\' is accepted.</summary>
        Public Function Open(Filename As String) As Workbook
            If Path.DirectorySeparatorChar <> "\"c Then Filename = Filename.Replace("\"c, "/"c)
            Dim book As New Workbook(Me, Path.GetFileName(Filename))
            Using stream = File.Open(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using reader = ExcelReaderFactory.CreateReader(stream)
                    Do
                        Dim sheet As New Worksheet(reader.Name)
                        While reader.Read()
                            Dim row(reader.FieldCount - 1) As Object
                            For c = 0 To reader.FieldCount - 1
                                row(c) = reader.GetValue(c)
                            Next
                            sheet.Rows.Add(row)
                        End While
                        book.Sheets.List.Add(sheet)
                    Loop While reader.NextResult()
                End Using
            End Using
            list.Add(book)
            Return book
        End Function

        ''' <summary>A new workbook with one empty sheet.</summary>
        Public Function Add() As Workbook
            Dim book As New Workbook(Me, "Book" & (list.Count + 1))
            book.Sheets.List.Add(New Worksheet("Sheet1"))
            list.Add(book)
            Return book
        End Function

        Friend Sub Remove(book As Workbook)
            list.Remove(book)
        End Sub

        Friend Sub Clear()
            list.Clear()
        End Sub
    End Class

    <ComVisible(True)>
    Public Class Workbook
        Private ReadOnly owner As Workbooks
        Private ReadOnly sheetList As New Sheets()

        Friend Sub New(owner As Workbooks, name As String)
            Me.owner = owner
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return sheetList
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return sheetList
            End Get
        End Property

        Public Sub Close()
            owner.Remove(Me)
        End Sub
    End Class

    <ComVisible(True)>
    Public Class Sheets
        Friend ReadOnly List As New List(Of Worksheet)

        ''' <summary>1-based.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                ' A sheet name given as Index throws here, while Excel looks the sheet up by name.
                Return List(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
    End Class

    <ComVisible(True)>
    Public Class Worksheet
        Friend ReadOnly Rows As New List(Of Object())

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property Name As String

        ''' <summary>1-based row and column.</summary>
        Public ReadOnly Property Cells(RowIndex As Integer, ColumnIndex As Integer) As Range
            Get
                Dim v As Object = Nothing
                If RowIndex >= 1 AndAlso RowIndex <= Rows.Count AndAlso ColumnIndex >= 1 AndAlso
                        ColumnIndex <= Rows(RowIndex - 1).Length Then v = Rows(RowIndex - 1)(ColumnIndex - 1)
                Return New Range(v)
            End Get
        End Property

        ''' <summary>
        ''' Does nothing; in Excel it activates the sheet.
        ''' </summary>
        Public Sub [Select]()
        End Sub
    End Class

    <ComVisible(True)>
    Public Class Range
        Private ReadOnly v As Object

        Friend Sub New(v As Object)
            ' Numbers come back as Double, as from Excel.
            If v IsNot Nothing AndAlso TypeOf v IsNot String AndAlso TypeOf v IsNot Boolean AndAlso
                    TypeOf v IsNot DateTime AndAlso TypeOf v Is IConvertible Then v = Convert.ToDouble(v)
            Me.v = v
        End Sub

        ''' <summary>Double for numbers, String for text; a blank cell gives "" (not Nothing), so callers that
        ''' assign it to a String, pass it to Val or call .Contains on it go on working.</summary>
        Public ReadOnly Property Value As Object
            Get
                Return If(v, "")
            End Get
        End Property

        ''' <summary>The cell as text, "" for a blank cell.</summary>
        Public ReadOnly Property Text As String
            Get
                ' Convert.ToString of the stored value, so no number format is applied; Excel
                ' gives the text as the cell displays it.
                Return If(v Is Nothing, "", Convert.ToString(v))
            End Get
        End Property
    End Class

End Namespace
