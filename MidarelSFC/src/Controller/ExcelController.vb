' Wraps one Infragistics Excel workbook and keeps a current worksheet, which every cell read and
' write goes through. The constructor or Load sets both the workbook and the current sheet. The
' Sheet setter and AddSheet move the current sheet, while DeleteSheet removes a sheet without
' moving it. Cell methods take the column before the row, yet look up the row first. Save writes
' the whole workbook, and Dispose drops both references, after which any further member call fails
' on Nothing.
Option Strict On

Imports Infragistics.Excel

Namespace Controller
    ''' <summary>
    ''' エクセルブックを開き、シートの切替、読込、保存を行います。
    ''' </summary>
    ''' <remarks>基本的な１シート・１ブックの動作のみ。それより複雑な動作が必要になる都度追加する事</remarks>
    Public Class ExcelController
        Implements IDisposable

        ''' <summary>
        ''' The open workbook; Load replaces it wholesale, so sheets added earlier are lost unless
        ''' saved first.
        ''' </summary>
        Private _workbook As Workbook
        ''' <summary>
        ''' The current sheet, used by Sheet, SetSheetHidden and every cell method; it belongs to
        ''' _workbook except after DeleteSheet removes it.
        ''' </summary>
        Private _worksheet As Worksheet
        ''' <summary>
        ''' ブックの最大シート数を取得します。
        ''' </summary>
        ''' <value>ブックの最大シート数</value>
        ''' <returns>ブックの最大シート数</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MaxSheets() As Integer
            Get
                ' Hidden sheets are counted as well.
                Return _workbook.Worksheets.Count
            End Get
        End Property
        ''' <summary>
        ''' シートを切り替えます
        ''' </summary>
        ''' <value>Stringの場合：切り替えたいシート名　Integerの場合：切り替えたいシートのIndex</value>
        ''' <returns>隠しシートも含めて、シートを切り替える場合にシート名を取得します。シート名で指定</returns>
        ''' <remarks></remarks>
        Public Property Sheet() As Object
            Get
                ' Returns the name even when the sheet was chosen by index, so reading Sheet and
                ' setting it back selects the same sheet by name.
                Return _worksheet.Name
            End Get
            Set(value As Object)
                ' Only String and Integer are honored; a Long, Short or any other value leaves the
                ' current sheet unchanged without an error. Under Option Strict On the value must
                ' be converted with CStr or CInt before indexing.
                If TypeOf value Is String Then
                    _worksheet = _workbook.Worksheets(CStr(value))
                ElseIf TypeOf value Is Integer Then
                    ' An index selects by position in the Worksheets collection, hidden sheets
                    ' included.
                    _worksheet = _workbook.Worksheets(CInt(value))
                End If
            End Set
        End Property

        ''' <summary>
        ''' A new controller starts with a blank workbook holding a single sheet named Sheet1, which
        ''' is current.
        ''' </summary>
        Public Sub New()
            _workbook = New Workbook()
            _worksheet = _workbook.Worksheets.Add("Sheet1")
        End Sub
        ''' <summary>
        ''' ファイルを開きます
        ''' </summary>
        ''' <param name="fileName">開きたいファイル名[PATHも必要]</param>
        ''' <remarks></remarks>
        Public Sub Load(ByVal fileName As String)
            ' This overload always reads an existing file and never takes the new-workbook branch.
            Load(fileName, False)
        End Sub

        ''' <summary>
        ''' ファイルを開きます
        ''' </summary>
        ''' <param name="fileName">開きたいファイル名[PATHも必要]</param>
        ''' <param name="createNewFile">存在しないファイルの場合、ブックを新規作成するならばTrue</param>
        ''' <remarks></remarks>
        Public Sub Load(ByVal fileName As String, ByVal createNewFile As Boolean)
            ' When createNewFile is True, fileName is not read at all: the open workbook is
            ' replaced by a blank one with Sheet1, the same state the constructor builds.
            If createNewFile Then
                _workbook = New Workbook()
                _worksheet = _workbook.Worksheets.Add("Sheet1")
            Else
                _workbook = Workbook.Load(fileName)
                ' The first sheet becomes current, whether or not it is hidden.
                _worksheet = _workbook.Worksheets(0)
            End If
        End Sub

        ''' <summary>
        ''' ファイルを保存します。
        ''' </summary>
        ''' <param name="fileName">保存したいファイル名[PATHも必要]</param>
        ''' <remarks></remarks>
        Public Sub Save(ByVal fileName As String)
            ' Writes every sheet of the workbook, not only the current one.
            _workbook.Save(fileName)
        End Sub

        ''' <summary>
        ''' ファイルを保存します。
        ''' </summary>
        ''' <param name="fileName">保存したいファイル名[PATHも必要]</param>
        ''' <param name="iPackage">Open Xml形式(xlsx)で保存する場合「New Infragistics.Documents.Excel.ExcelPackageFactory」を、
        ''' 互換モードで保存する場合「New Infragistics.Documents.Excel.OpenXmlPackageFactory」を指定</param>
        ''' <remarks></remarks>
        Public Sub Save(ByVal fileName As String, ByVal iPackage As IPackageFactory)
            _workbook.Save(fileName, iPackage)
        End Sub
        ''' <summary>
        ''' シートを追加します。
        ''' </summary>
        ''' <param name="sheetName">追加するシート名</param>
        ''' <remarks></remarks>
        Public Sub AddSheet(ByVal sheetName As String)
            AddSheet(sheetName, False)
        End Sub
        ''' <summary>
        ''' シートを追加します。
        ''' </summary>
        ''' <param name="sheetName">追加するシート名</param>
        ''' <param name="hidden">隠しシートにする場合True</param>
        ''' <remarks></remarks>
        Public Sub AddSheet(ByVal sheetName As String, ByVal hidden As Boolean)
            ' The added sheet becomes current before SetSheetHidden runs, so that call hides the
            ' new sheet; swapping the two steps would hide the previously current sheet instead.
            _worksheet = _workbook.Worksheets.Add(sheetName)
            If hidden Then
                SetSheetHidden()
            End If
        End Sub
        ''' <summary>
        ''' シートを削除します。
        ''' </summary>
        ''' <remarks>シート名を引数に指定しなかった場合、現在開いているシートを削除します。</remarks>
        Public Sub DeleteSheet()
            ' _worksheet is left as it is, so after deleting the current sheet, set Sheet to
            ' another sheet before any cell or hide call.
            DeleteSheet(_worksheet.Name)
        End Sub
        ''' <summary>
        ''' シートを削除します。
        ''' </summary>
        ''' <param name="sheetName">削除するシート名</param>
        ''' <remarks></remarks>
        Public Sub DeleteSheet(ByVal sheetName As String)
            ' The sheet is looked up by name before removal; ExistsSheet can check the name
            ' beforehand.
            _workbook.Worksheets.Remove(_workbook.Worksheets(sheetName))
        End Sub
        ''' <summary>
        ''' 引数で指定されたシートがワークブック内に存在するかを判定します
        ''' </summary>
        ''' <param name="sheetName">シート名</param>
        ''' <returns>存在した場合にTrue、それ以外はFalse</returns>
        ''' <remarks></remarks>
        Public Function ExistsSheet(ByVal sheetName As String) As Boolean
            Return _workbook.Worksheets.Exists(sheetName)
        End Function
        ''' <summary>
        ''' 現在のシートを隠しシートに設定します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetSheetHidden()
            _worksheet.DisplayOptions.Visibility = WorksheetVisibility.Hidden
        End Sub
        ''' <summary>
        ''' セルに値を設定します
        ''' </summary>
        ''' <param name="column">列</param>
        ''' <param name="row">行</param>
        ''' <param name="value">設定する値</param>
        ''' <remarks></remarks>
        Public Sub SetValue(ByVal column As Integer, ByVal row As Integer, ByVal value As Object)
            ' Arguments come column first, row second, but the lookup goes through the row, so
            ' SetValue(3, 1, v) writes row 1, column 3.
            Dim sx As WorksheetCell = _worksheet.Rows(row).Cells(column)
            sx.Value = value
        End Sub
        ''' <summary>
        ''' 指定列に対し値を設定します
        ''' </summary>
        ''' <param name="startRow">最初の行</param>
        ''' <param name="column">列</param>
        ''' <param name="value">設定する値の配列</param>
        ''' <remarks></remarks>
        Public Sub SetValuesColumn(ByVal startRow As Integer, ByVal column As Integer, ByVal value() As Object)
            Dim ix As Integer
            ' Each element goes one row further down: startRow 2 with three values fills rows 2, 3
            ' and 4 of the column, and an empty array writes nothing.
            For ix = 0 To value.Length - 1
                _worksheet.Rows(ix + startRow).Cells(column).Value = value(ix)
            Next
        End Sub
        ''' <summary>
        ''' 指定行に対し値を設定します
        ''' </summary>
        ''' <param name="startColumn">列</param>
        ''' <param name="row">行</param>
        ''' <param name="value">設定する値の配列</param>
        ''' <remarks></remarks>
        Public Sub SetValuesRow(ByVal startColumn As Integer, ByVal row As Integer, ByVal value() As Object)
            Dim ix As Integer
            ' Each element goes one column to the right: startColumn 4 with two values fills
            ' columns 4 and 5 of the row.
            For ix = 0 To value.Length - 1
                _worksheet.Rows(row).Cells(startColumn + ix).Value = value(ix)
            Next
        End Sub
        ''' <summary>
        ''' 指定セルの値を取得します
        ''' </summary>
        ''' <param name="column">列</param>
        ''' <param name="row">行</param>
        ''' <returns>値</returns>
        ''' <remarks></remarks>
        Public Function GetValue(ByVal column As Integer, ByVal row As Integer) As Object
            Dim sx As WorksheetCell = _worksheet.Rows(row).Cells(column)
            Return sx.Value
        End Function
        ''' <summary>
        ''' 指定セルの値を取得します
        ''' </summary>
        ''' <param name="startRow">開始行</param>
        ''' <param name="rowCount">取得する行の数</param>
        ''' <param name="startColumn">開始列</param>
        ''' <param name="columnCount">取得する列の数</param>
        ''' <returns>Objectの二次元配列[行,列]</returns>
        ''' <remarks></remarks>
        Public Function GetValues(ByVal startRow As Integer, ByVal rowCount As Integer, ByVal startColumn As Integer, ByVal columnCount As Integer) As Object
            ' The array is indexed [row, column] and is returned as Object, so callers cast it to
            ' Object(,). Upper bounds are count minus 1, so a count of 0 gives an empty dimension
            ' and the loops do not run.
            Dim values(rowCount - 1, columnCount - 1) As Object
            Dim ci As Integer
            Dim ri As Integer
            For ci = 0 To values.GetLength(1) - 1
                For ri = 0 To values.GetLength(0) - 1
                    ' Example: with startRow 1 and startColumn 3, the cell at row 2, column 4
                    ' lands in values(1, 1).
                    values(ri, ci) = _worksheet.Rows(startRow + ri).Cells(startColumn + ci).Value
                Next
            Next
            Return values
        End Function
#Region " Dispose "
        '' 重複する呼び出しを検出するには
        Private disposedValue As Boolean = False
        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The disposing flag is not consulted; both references are cleared on the first call
            ' only, and later calls change nothing.
            If Not Me.disposedValue Then
                _worksheet = Nothing
                _workbook = Nothing
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Visual Basic はこのコードを追加し、正しく実装可能な
        ' Disposeメソッドが定義可能なように設計しています。
        Public Sub Dispose() Implements IDisposable.Dispose
            ' このコードは変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
#End Region
    End Class
End Namespace
