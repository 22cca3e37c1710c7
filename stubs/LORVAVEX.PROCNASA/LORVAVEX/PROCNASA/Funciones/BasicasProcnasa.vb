' Stand-in for the maker's general helpers LORVAVEX.PROCNASA.Funciones (module BasicasProcnasa, whose members the
' namespace and its Imports reach).
Imports System.Text
Imports System.Globalization

Namespace LORVAVEX.PROCNASA.Funciones
    Public Module BasicasProcnasa
        ''' <summary>Doubles single quotes for a T-SQL string literal.</summary>
        Public Function sqlEscape(Value As String) As String
            Return If(Value, "").Replace("'", "''")
        End Function

        ''' <summary>The folder path ending in a separator.</summary>
        Public Function mod_path_(Path As String) As String
            Path = If(Path, "").Trim()
            If Path = "" OrElse Path.EndsWith("\") OrElse Path.EndsWith("/") Then Return Path
            Return Path & If(Path.Contains("\"), "\", IO.Path.DirectorySeparatorChar.ToString())
        End Function

        ''' <summary>Removes accents and keeps letters, digits, spaces and underscores only (callers compare against names like CANCELADO_SIN_ACEPTACION).</summary>
        Public Function RemoveSpecialCharacters(Value As String) As String
            Dim sb As New StringBuilder()
            For Each c In If(Value, "").Normalize(NormalizationForm.FormD)
                If Char.IsLetterOrDigit(c) OrElse c = " "c OrElse c = "_"c Then sb.Append(c)
            Next
            Return sb.ToString().Normalize(NormalizationForm.FormC)
        End Function

        ''' <summary>Value cut to at most Length characters (Nothing gives Filler, or "").</summary>
        Public Function StringLimit(Value As String, Length As Integer, Optional Filler As String = Nothing) As String
            If Value Is Nothing Then Return If(Filler, "")
            Return If(Value.Length > Length, Value.Substring(0, Length), Value)
        End Function

        ''' <summary>Encodes a key string (stand-in: AES-256 of CLS_Encryption).</summary>
        Public Function Codifica_(Value As String) As String
            Return PROCNASA.BusinessLayer.CLS_Encryption.AES256_Encrypt(Value)
        End Function

        ''' <summary>Decodes what Codifica_ encoded; anything else gives "".</summary>
        Public Function Decodifica_(Value As String) As String
            Return PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(Value)
        End Function

        ''' <summary>F4 help: shows the rows of Table (filtered by Filter) with up to four Field/Caption columns (those given); returns the row chosen, or Nothing.</summary>
        Public Function ayudaF4x_(Table As DataTable, Optional Filter As String = "", Optional Title As String = "", Optional Field1 As String = "", Optional Caption1 As String = "",
                                  Optional Field2 As String = "", Optional Caption2 As String = "", Optional Field3 As String = "", Optional Caption3 As String = "",
                                  Optional Field4 As String = "", Optional Caption4 As String = "") As DataRow
            Dim view As New DataView(Table) With {.RowFilter = If(Filter, "")}
            Using f As New Form With {.Text = Title, .Width = 640, .Height = 420, .StartPosition = FormStartPosition.CenterParent},
                  g As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoGenerateColumns = False, .DataSource = view}
                For Each p In {({Field1, Caption1}), ({Field2, Caption2}), ({Field3, Caption3}), ({Field4, Caption4})}
                    If Not String.IsNullOrEmpty(p(0)) AndAlso Table.Columns.Contains(p(0)) Then
                        g.Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = p(0), .HeaderText = If(String.IsNullOrEmpty(p(1)), p(0), p(1)), .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
                    End If
                Next
                Dim chosen As DataRow = Nothing
                AddHandler g.CellDoubleClick, Sub(s, e)
                                                  If e.RowIndex >= 0 Then chosen = view(e.RowIndex).Row : f.DialogResult = DialogResult.OK
                                              End Sub
                f.Controls.Add(g)
                f.ShowDialog()
                Return chosen
            End Using
        End Function
    End Module
End Namespace
