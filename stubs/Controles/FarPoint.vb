' Stand-in for FarPoint Spread, which is not served here: a grid on Windows Forms that shows each
' sheet of a workbook, one tab per sheet, read through ExcelDataReader. Protect makes a sheet
' read-only; Reset empties the control.
Imports System.ComponentModel
Imports System.IO
Imports ExcelDataReader

Namespace FarPoint.Win.Spread
    ''' <summary>
    ''' OpenExcel first empties the tabs and Sheets together, then adds one SheetView and one tab
    ''' for each workbook sheet in the reader's order, so Sheets(i) sits on tab i. Columns are
    ''' lettered the way a spreadsheet letters them.
    ''' </summary>
    Public Class TipAppearance
        Public Property BackColor As Color
        Public Property ForeColor As Color
        Public Property Font As Font
    End Class

    Public Class SheetView
        Inherits DataGridView

        Public Sub New()
            Dock = DockStyle.Fill
            AllowUserToAddRows = False
        End Sub

        Public Property Protect As Boolean
            Get
                Return [ReadOnly]
            End Get
            Set(ByVal value As Boolean)
                [ReadOnly] = value
            End Set
        End Property
    End Class

    Public Class FpSpread
        Inherits TabControl
        Implements ISupportInitialize

        Public Property BorderStyle As BorderStyle
        Public Property TextTipAppearance As TipAppearance
        Public ReadOnly Property Sheets As New List(Of SheetView)

        Public Property ActiveSheetIndex As Integer
            Get
                Return SelectedIndex
            End Get
            Set(ByVal value As Integer)
                If value < TabCount Then SelectedIndex = value
            End Set
        End Property

        Public Sub OpenExcel(ByVal fileName As String)
            Reset()
            Using arquivo As Stream = File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using leitor As IExcelDataReader = ExcelReaderFactory.CreateReader(arquivo)
                    Do
                        Dim planilha As New SheetView
                        For coluna As Integer = 0 To leitor.FieldCount - 1
                            planilha.Columns.Add("C" & coluna, NomeColuna(coluna))
                        Next
                        While leitor.Read()
                            planilha.Rows.Add(Enumerable.Range(0, leitor.FieldCount).Select(Function(coluna) leitor.GetValue(coluna)).ToArray())
                        End While
                        Dim aba As New TabPage(leitor.Name)
                        aba.Controls.Add(planilha)
                        TabPages.Add(aba)
                        Sheets.Add(planilha)
                    Loop While leitor.NextResult()
                End Using
            End Using
        End Sub

        Public Sub Reset()
            TabPages.Clear()
            Sheets.Clear()
        End Sub

        ' A, B, ... Z, AA, AB, ...
        Private Shared Function NomeColuna(ByVal indice As Integer) As String
            Return If(indice >= 26, NomeColuna(indice \ 26 - 1), "") & ChrW(AscW("A"c) + indice Mod 26)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
