' Writes rows of worksheet-style data to text files, with one Shared function per layout. Each
' function reads column 1 of several two-dimensional Object arrays for rows 1 through pnrig and
' builds one record per row by joining the cells with a fixed separator (CrLf, an apostrophe or a
' hyphen). It writes each record through a StreamWriter and returns True when the write completes.
' Each function first calls reset_archivio on the target path and writes nothing unless that call
' returns True. A Nothing cell becomes the literal NULL so later fields keep their place, and so
' does a Nothing array, which is checked for every array except the date array of the first two
' functions. Any exception closes the writer and leaves the result False.
Partial Public Class cSheetExcelBulkQuotes

    ''' <summary>
    ''' Writes each row as a block of seven lines rather than one line: the date, pszxlr in upper
    ''' case, then paryselloghi, parymarche, parymodelli, parydescrmodello and parymatricoli.
    ''' Example: pnrig = 3 gives 21 lines in the file. Every array must have indices up to pnrig in
    ''' column 1, and a smaller array raises an exception that the catch turns into False. When
    ''' pnrig is 0 or negative the loop does not run, yet the file is still created with no content
    ''' and True is returned.
    ''' </summary>
    Private Shared Function exportdati(ByRef pszxlr As String, ByRef pnrig As Integer, ByRef pszfile As String, ByRef parydata As Object(,), ByRef paryselloghi As Object(,), ByRef parymarche As Object(,), ByRef parymodelli As Object(,), ByRef parydescrmodello As Object(,), ByRef parymatricoli As Object(,)) As Boolean

        Dim cr As String
        Dim sw As System.IO.StreamWriter
        Dim val As String
        Dim adata As Date
        Dim i As Integer
        ' The result stays False on every path except a completed write: it stays False when
        ' reset_archivio returns False and when any step throws.
        exportdati = False
        Try
            ' CrLf as the field separator puts each field on its own line inside the record.
            cr = ControlChars.CrLf
            If reset_archivio(pszfile) Then
                ' The StreamWriter(path) constructor creates the file or overwrites an existing
                ' one, writing UTF-8; it is reached only after reset_archivio has returned True.
                sw = New System.IO.StreamWriter(pszfile)
                ' Rows are numbered from 1, so pnrig is both the row count and the last index
                ' read.
                For i = 1 To pnrig
                    val = String.Empty
                    ' An empty date cell writes NULL in place of the date, so every record has
                    ' the same number of lines.
                    If Not parydata(i, 1) Is Nothing Then
                        ' parydata itself is indexed without a Nothing check, so a Nothing date
                        ' array throws and the function returns False. CDate keeps a Date value as
                        ' it is and parses a string with the current culture; a cell it cannot
                        ' convert also ends in the catch.
                        adata = CDate(parydata(i, 1))
                        ' In the dd/MM/yyyy pattern the day comes before the month, and "/" stands
                        ' for the culture's date separator. ToUpper follows the current culture,
                        ' and a Nothing pszxlr throws here and in the Else branch alike.
                        val = val & adata.ToString("dd/MM/yyyy") & cr & pszxlr.ToUpper & cr
                    Else
                        val = val & "NULL" & cr & pszxlr.ToUpper & cr
                    End If
                    ' Both the array and the cell are tested, so a missing column and a missing
                    ' value produce the same NULL line.
                    If Not paryselloghi Is Nothing Then
                        If Not paryselloghi(i, 1) Is Nothing Then
                            val = val & paryselloghi(i, 1) & cr
                        Else
                            val = val & "NULL" & cr
                        End If
                    Else
                        val = val & "NULL" & cr
                    End If

                    If Not parymarche Is Nothing Then
                        If Not parymarche(i, 1) Is Nothing Then
                            val = val & parymarche(i, 1) & cr
                        Else
                            val = val & "NULL" & cr
                        End If
                    Else
                        val = val & "NULL" & cr
                    End If

                    If Not parymodelli Is Nothing Then
                        If Not parymodelli(i, 1) Is Nothing Then
                            val = val & parymodelli(i, 1) & cr
                        Else
                            val = val & "NULL" & cr
                        End If
                    Else
                        val = val & "NULL" & cr
                    End If

                    If Not parydescrmodello Is Nothing Then
                        If Not parydescrmodello(i, 1) Is Nothing Then
                            val = val & parydescrmodello(i, 1) & cr
                        Else
                            val = val & "NULL" & cr
                        End If
                    Else
                        val = val & "NULL" & cr
                    End If

                    If Not parymatricoli Is Nothing Then
                        If Not parymatricoli(i, 1) Is Nothing Then
                            ' The last field takes no CrLf; WriteLine supplies the line end, so
                            ' consecutive records follow without a blank line between them.
                            val = val & parymatricoli(i, 1)
                        Else
                            val = val & "NULL"
                        End If
                    Else
                        val = val & "NULL"
                    End If

                    ' Each record is written as soon as it is built, so if a later row fails, the
                    ' rows already written stay in the file once the catch closes it.
                    sw.WriteLine(val)
                Next
                sw.Close()
                ' True is set only after Close has flushed the buffered text to disk.
                exportdati = True
            End If
        Catch ex As Exception
            ' Close flushes and releases the file after a failure. The exception goes no further
            ' and shows only as the False result.
            If Not sw Is Nothing Then sw.Close()
        End Try

    End Function

    'prepara l'export in formato csv
    Private Shared Function exportdaticsv(ByRef pszxlr As String, ByRef pnrig As Integer, ByRef pszfile As String, ByRef parydata As Object(,), ByRef paryselloghi As Object(,), ByRef parymarche As Object(,), ByRef parymodelli As Object(,), ByRef parydescrmodello As Object(,), ByRef parymatricoli As Object(,)) As Boolean

        Dim cr As String
        Dim sw As System.IO.StreamWriter
        Dim val As String
        Dim adata As Date
        Dim i As Integer
        ' Uses the same row loop as the CrLf version above, but each row goes on a single line
        ' with an apostrophe between its six fields. The row holds the date and the five other
        ' arrays, without pszxlr, and a header line comes before the rows.
        exportdaticsv = False
        Try
            ' Example: a date cell plus cells a, b, c, d, e give <date>'a'b'c'd'e; with the
            ' parymarche array Nothing the line becomes <date>'a'NULL'c'd'e.
            cr = "'"
            If reset_archivio(pszfile) Then
                sw = New System.IO.StreamWriter(pszfile)
                ' The header is written once, before the loop, so it is present even when pnrig is
                ' 0 or a later row fails.
                val = "DATA; PREZZO DOWNLOAD; SELLER (loghi); MARCHE; DESIGNAZIONE MODELLI; DESCRIZIONE MODELLI; CODICI MODELLI (matricoli)"
                sw.WriteLine(val)

                For i = 1 To pnrig
                    val = String.Empty
                    ' An empty date cell writes NULL in place of the date, so the following fields
                    ' keep their positions.
                    If Not parydata(i, 1) Is Nothing Then
                        ' As in the CrLf version, parydata is indexed without a Nothing test, so a
                        ' Nothing array or an unconvertible cell ends in the catch with a False
                        ' result.
                        adata = CDate(parydata(i, 1))
                        val = val & adata.ToString("dd/MM/yyyy") & cr
                    Else
                        val = val & "NULL" & cr
                    End If
                    If Not paryselloghi Is Nothing Then
                        If Not paryselloghi(i, 1) Is Nothing Then
                            val = val & paryselloghi(i, 1) & cr
                        Else
                            val = val & "NULL" & cr
                        End If
                    Else
                        val = val & "NULL" & cr
                    End If

                    If Not parymarche Is Nothing Then
                        If Not parymarche(i, 1) Is Nothing Then
                            val = val & parymarche(i, 1) & cr
                        Else
                            val = val & "NULL" & cr
                        End If
                    Else
                        val = val & "NULL" & cr
                    End If

                    If Not parymodelli Is Nothing Then
                        If Not parymodelli(i, 1) Is Nothing Then
                            val = val & parymodelli(i, 1) & cr
                        Else
                            val = val & "NULL" & cr
                        End If
                    Else
                        val = val & "NULL" & cr
                    End If

                    If Not parydescrmodello Is Nothing Then
                        If Not parydescrmodello(i, 1) Is Nothing Then
                            val = val & parydescrmodello(i, 1) & cr
                        Else
                            val = val & "NULL" & cr
                        End If
                    Else
                        val = val & "NULL" & cr
                    End If

                    If Not parymatricoli Is Nothing Then
                        If Not parymatricoli(i, 1) Is Nothing Then
                            val = val & parymatricoli(i, 1)
                        Else
                            val = val & "NULL"
                        End If
                    Else
                        val = val & "NULL"
                    End If
                    sw.WriteLine(val)
                Next
                sw.Close()
                exportdaticsv = True
            End If
        Catch ex As Exception
            ' Closing here keeps the header and any complete rows already written.
            If Not sw Is Nothing Then sw.Close()

        End Try

    End Function

    ''' <summary>
    ''' Writes one line per row with ten apostrophe-separated fields: pszxlr, pszseller, the date,
    ''' an empty field, then parycodmodellomadre, parymarche, parymodelli, parydescrmodello,
    ''' parymatricoli and parydescrizionemodellomadre. The two strings from the caller repeat
    ''' unchanged on every row. Example: with pszxlr A, pszseller S and the six cells c1 to c6
    ''' filled, the line is A'S'&lt;date&gt;''c1'c2'c3'c4'c5'c6. The header line goes out once,
    ''' before the rows.
    ''' </summary>
    Private Shared Function exportdati(ByRef pszxlr As String, ByRef pnrig As Integer, ByRef pszfile As String, ByRef pszseller As String, ByRef parydata As Object(,), ByRef parycodmodellomadre As Object(,), ByRef parymarche As Object(,), ByRef parymodelli As Object(,), ByRef parydescrmodello As Object(,), ByRef parymatricoli As Object(,), ByRef parydescrizionemodellomadre As Object(,)) As Boolean

        '<DATA>;GFKDATA;SELLER BUSCA;MARCHE;DESIGNAZIONE MODELLI; DESCRIZIONE MODELLI; CODICI MODELLI

        Dim aszsqr As String
        Dim sw As System.IO.StreamWriter
        Dim val As String
        Dim adata As Date
        Dim i As Integer
        exportdati = False
        Try
            ' aszsqr is the field separator; the & "" & between two separators in the date step is
            ' what yields the empty fourth field.
            aszsqr = "'"
            If reset_archivio(pszfile) Then
                sw = New System.IO.StreamWriter(pszfile)
                val = "DATA;GFKDATA;SELLER BUSCA;MARCHE;DESIGNAZIONE MODELLI; DESCRIZIONE MODELLI; CODICI MODELLI"
                sw.WriteLine(val)
                For i = 1 To pnrig
                    ' The row is rebuilt from pszxlr and pszseller at the start of each iteration,
                    ' so nothing carries over from the previous row.
                    val = pszxlr & aszsqr & pszseller & aszsqr
                    ' When the whole date array is Nothing, the row gets "NULL" followed directly
                    ' by today's date, with no separator between them. When only this row's cell
                    ' is empty, NULL stands in place of the date, so later fields keep their places.
                    If Not parydata Is Nothing Then
                        If Not parydata(i, 1) Is Nothing Then
                            ' CDate accepts a Date cell as it is and parses a string cell with the
                            ' current culture; a failure jumps to the catch after earlier rows
                            ' have been written.
                            adata = CDate(parydata(i, 1))
                            val = val & adata.ToString("dd/MM/yyyy") & aszsqr & "" & aszsqr
                        Else
                            val = val & "NULL" & aszsqr & "" & aszsqr
                        End If
                    Else
                        val = val & "NULL" & Today.ToString("dd/MM/yyyy") & aszsqr & "" & aszsqr
                    End If

                    If Not parycodmodellomadre Is Nothing Then
                        If Not parycodmodellomadre(i, 1) Is Nothing Then
                            val = val & parycodmodellomadre(i, 1) & aszsqr
                        Else
                            val = val & "NULL" & aszsqr
                        End If
                    Else
                        val = val & "NULL" & aszsqr
                    End If

                    If Not parymarche Is Nothing Then
                        If Not parymarche(i, 1) Is Nothing Then
                            val = val & parymarche(i, 1) & aszsqr
                        Else
                            val = val & "NULL" & aszsqr
                        End If
                    Else
                        val = val & "NULL" & aszsqr
                    End If

                    If Not parymodelli Is Nothing Then
                        If Not parymodelli(i, 1) Is Nothing Then
                            val = val & parymodelli(i, 1) & aszsqr
                        Else
                            val = val & "NULL" & aszsqr
                        End If
                    Else
                        val = val & "NULL" & aszsqr
                    End If

                    If Not parydescrmodello Is Nothing Then
                        If Not parydescrmodello(i, 1) Is Nothing Then
                            val = val & parydescrmodello(i, 1) & aszsqr
                        Else
                            val = val & "NULL" & aszsqr
                        End If
                    Else
                        val = val & "NULL" & aszsqr
                    End If

                    If Not parymatricoli Is Nothing Then
                        If Not parymatricoli(i, 1) Is Nothing Then
                            val = val & parymatricoli(i, 1) & aszsqr
                        Else
                            val = val & "NULL" & aszsqr
                        End If
                    Else
                        val = val & "NULL" & aszsqr
                    End If

                    ' This last field gets no trailing separator because WriteLine ends the line.
                    If Not parydescrizionemodellomadre Is Nothing Then
                        If Not parydescrizionemodellomadre(i, 1) Is Nothing Then
                            val = val & parydescrizionemodellomadre(i, 1)
                        Else
                            val = val & "NULL"
                        End If
                    Else
                        val = val & "NULL"
                    End If

                    sw.WriteLine(val)
                Next
                sw.Close()
                exportdati = True
            End If
        Catch ex As Exception
            If Not sw Is Nothing Then sw.Close()

        End Try

    End Function

    ''' <summary>
    ''' Writes hyphen-separated single-line rows with seven fields: the date, an empty field from
    ''' the &amp; "" &amp; step, then paryselloghi, parymarche, parymodelli, parydescrmodello and
    ''' parymatricoli. pszxlr is not part of the output and no header line is written. Example: a
    ''' date cell plus cells a to e give &lt;date&gt;--a-b-c-d-e.
    ''' </summary>
    Private Shared Function exportdatitxt(ByRef pszxlr As String, ByRef pnrig As Integer, ByRef pszfile As String, ByRef parydata As Object(,), ByRef paryselloghi As Object(,), ByRef parymarche As Object(,), ByRef parymodelli As Object(,), ByRef parydescrmodello As Object(,), ByRef parymatricoli As Object(,)) As Boolean
        Dim ret As Boolean

        ' ret collects the outcome and is copied into the function result once, after the Try
        ' block.
        ret = False

        Dim aszdati As String = String.Empty
        Dim i As Integer
        Dim adata As Date
        Dim asz As String
        Dim sw As System.IO.StreamWriter

        Try
            asz = "-"
            If reset_archivio(pszfile) Then
                sw = New System.IO.StreamWriter(pszfile)
                For i = 1 To pnrig
                    aszdati = String.Empty
                    ' A date array that is Nothing yields "NULL" joined to today's date. An empty
                    ' cell writes NULL in place of the date.
                    If Not parydata Is Nothing Then
                        If Not parydata(i, 1) Is Nothing Then
                            ' A cell that CDate cannot convert throws here; the catch closes the
                            ' file, so earlier rows remain and the result is False.
                            adata = CDate(parydata(i, 1))
                            aszdati = aszdati & adata.ToString("dd/MM/yyyy") & asz & "" & asz
                        Else
                            aszdati = aszdati & "NULL" & asz & "" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & Today.ToString("dd/MM/yyyy") & asz & "" & asz
                    End If

                    If Not paryselloghi Is Nothing Then
                        If Not paryselloghi(i, 1) Is Nothing Then
                            aszdati = aszdati & paryselloghi(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parymarche Is Nothing Then
                        If Not parymarche(i, 1) Is Nothing Then
                            aszdati = aszdati & parymarche(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parymodelli Is Nothing Then
                        If Not parymodelli(i, 1) Is Nothing Then
                            aszdati = aszdati & parymodelli(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parydescrmodello Is Nothing Then
                        If Not parydescrmodello(i, 1) Is Nothing Then
                            aszdati = aszdati & parydescrmodello(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parymatricoli Is Nothing Then
                        If Not parymatricoli(i, 1) Is Nothing Then
                            aszdati = aszdati & parymatricoli(i, 1)
                        Else
                            aszdati = aszdati & "NULL"
                        End If
                    Else
                        aszdati = aszdati & "NULL"
                    End If
                    sw.WriteLine(aszdati)
                Next
                sw.Close()
                ret = True
            End If
        Catch ex As Exception
            If Not sw Is Nothing Then sw.Close()

        End Try

        ' This line is reached on every path: ret is True only when the loop and Close finished,
        ' and False when reset_archivio declined or an exception occurred.
        exportdatitxt = ret

    End Function

    ''' <summary>
    ''' Writes hyphen-separated rows that start with pszxlr placed directly against the date, with
    ''' no separator, followed by paryselloghi, parymarche, parymodelli, parydescrmodello and
    ''' parymatricoli. Unlike exportdatitxt, no empty field follows the date. Example: pszxlr X, a
    ''' date cell and cells a to e give X&lt;date&gt;-a-b-c-d-e. No header line is written, and the
    ''' ten-argument list is what sets this overload apart from the nine-argument one.
    ''' </summary>
    Private Shared Function exportdati(ByRef pszxlr As String, ByRef pnrig As Integer, ByRef pszfile As String, ByRef pszseller As String, ByRef parydata As Object(,), ByRef paryselloghi As Object(,), ByRef parymarche As Object(,), ByRef parymodelli As Object(,), ByRef parydescrmodello As Object(,), ByRef parymatricoli As Object(,)) As Boolean
        Dim ret As Boolean
        ret = False
        Dim aszdati As String = String.Empty
        Dim i As Integer
        Dim adata As Date
        Dim asz As String
        Dim sw As System.IO.StreamWriter

        Try
            asz = "-"
            If reset_archivio(pszfile) Then
                sw = New System.IO.StreamWriter(pszfile)
                For i = 1 To pnrig
                    ' Seeding aszdati with pszxlr instead of an empty string puts it at the front
                    ' of each row; a Nothing pszxlr joins as an empty string under the & operator.
                    aszdati = pszxlr
                    If Not parydata Is Nothing Then
                        If Not parydata(i, 1) Is Nothing Then
                            adata = CDate(parydata(i, 1))
                            aszdati = aszdati & adata.ToString("dd/MM/yyyy") & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        ' With the whole date array Nothing, the field is NULL immediately
                        ' followed by today's date and then the hyphen; a Nothing cell gives only
                        ' NULL.
                        aszdati = aszdati & "NULL" & Today.ToString("dd/MM/yyyy") & asz
                    End If

                    If Not paryselloghi Is Nothing Then
                        If Not paryselloghi(i, 1) Is Nothing Then
                            aszdati = aszdati & paryselloghi(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parymarche Is Nothing Then
                        If Not parymarche(i, 1) Is Nothing Then
                            aszdati = aszdati & parymarche(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parymodelli Is Nothing Then
                        If Not parymodelli(i, 1) Is Nothing Then
                            aszdati = aszdati & parymodelli(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parydescrmodello Is Nothing Then
                        If Not parydescrmodello(i, 1) Is Nothing Then
                            aszdati = aszdati & parydescrmodello(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parymatricoli Is Nothing Then
                        If Not parymatricoli(i, 1) Is Nothing Then
                            aszdati = aszdati & parymatricoli(i, 1)
                        Else
                            aszdati = aszdati & "NULL"
                        End If
                    Else
                        aszdati = aszdati & "NULL"
                    End If
                    sw.WriteLine(aszdati)
                Next
                sw.Close()
                ret = True
            End If
        Catch ex As Exception
            If Not sw Is Nothing Then sw.Close()

        End Try
        exportdati = ret

    End Function

    ''' <summary>
    ''' Smallest overload: writes one date-price pair per line as &lt;date&gt;-&lt;price&gt;, taken
    ''' from column 1 of parydata and paryprezzo. Example: pnrig = 2 with both arrays filled gives
    ''' two lines, and a Nothing price cell gives &lt;date&gt;-NULL. There is no header and no
    ''' pszxlr, and this overload is the one chosen when exactly four arguments are passed.
    ''' </summary>
    Private Shared Function exportdati(ByRef pnrig As Integer, ByRef pszfile As String, ByRef parydata As Object(,), ByRef paryprezzo As Object(,)) As Boolean
        Dim ret As Boolean

        ret = False

        Dim i As Integer
        Dim asz As String
        Dim sw As System.IO.StreamWriter
        Dim aszdati As String = String.Empty
        Dim adata As Date

        Try
            ' The hyphen appears only between the two fields; the price closes the line.
            asz = "-"
            If reset_archivio(pszfile) Then
                sw = New System.IO.StreamWriter(pszfile)

                For i = 1 To pnrig
                    aszdati = String.Empty

                    ' When the date array is Nothing, "NULL" and today's date are joined without a
                    ' separator. An empty date cell writes NULL in place of the date.
                    If Not parydata Is Nothing Then
                        If Not parydata(i, 1) Is Nothing Then
                            adata = CDate(parydata(i, 1))
                            aszdati = aszdati & adata.ToString("dd/MM/yyyy") & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & Today.ToString("dd/MM/yyyy") & asz
                    End If

                    ' paryprezzo cells are joined through & with no explicit format, so a numeric
                    ' cell is written in its default string form under the current culture.
                    If Not paryprezzo Is Nothing Then
                        If Not paryprezzo(i, 1) Is Nothing Then
                            aszdati = aszdati & paryprezzo(i, 1)
                        Else
                            aszdati = aszdati & "NULL"
                        End If
                    Else
                        aszdati = aszdati & "NULL"
                    End If

                    sw.WriteLine(aszdati)
                Next
                sw.Close()
                ret = True
            End If

        Catch ex As Exception
            If Not sw Is Nothing Then sw.Close()

        End Try

        exportdati = ret

    End Function

    ''' <summary>
    ''' Writes a semicolon header of 18 names, then each row as six lines separated by CrLf: the
    ''' date, paryselloghi, parymarche, parymodelli, parydescrmodello and parymatricoli. Example:
    ''' pnrig = 2 gives 1 + 12 = 13 lines. The header text is fixed and does not depend on the
    ''' arrays passed. This overload takes no pszxlr and is selected by its eight arguments.
    ''' </summary>
    Private Shared Function exportdati(ByRef pnrig As Integer, ByRef pszfile As String, ByRef parydata As Object(,), ByRef paryselloghi As Object(,), ByRef parymarche As Object(,), ByRef parymodelli As Object(,), ByRef parydescrmodello As Object(,), ByRef parymatricoli As Object(,)) As Boolean
        Dim ret As Boolean

        ret = False

        Dim aszdati As String = String.Empty
        Dim i As Integer
        Dim adata As Date
        Dim asz As String
        Dim sw As System.IO.StreamWriter

        Try
            ' With CrLf between fields, the row's values stack vertically rather than running
            ' across one line.
            asz = ControlChars.CrLf
            If reset_archivio(pszfile) Then
                sw = New System.IO.StreamWriter(pszfile)
                ' The header is written once, before the loop, so it appears even when pnrig is 0.
                aszdati = "DATA;DESCRIZIONE;MARCHE;MODELLI;SOTTOMODELLI;COD.PROD;IMPORT. ORDINE;IMPORT.PREZZO;DOWNLOAD PREZZO;DATA;DESCRIZIONE;MARCHE;MODELLI;SOTTOMODELLI;COD.PROD;IMPORT. ORDINE;IMPORT.PREZZO;DOWNLOAD PREZZO"
                sw.WriteLine(aszdati)
                For i = 1 To pnrig
                    aszdati = String.Empty
                    If Not parydata Is Nothing Then
                        If Not parydata(i, 1) Is Nothing Then
                            adata = CDate(parydata(i, 1))
                            aszdati = aszdati & adata.ToString("dd/MM/yyyy") & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        ' A Nothing date array still yields exactly one line for the date: NULL
                        ' directly followed by today's date. A Nothing cell yields just NULL.
                        aszdati = aszdati & "NULL" & Today.ToString("dd/MM/yyyy") & asz
                    End If

                    If Not paryselloghi Is Nothing Then
                        If Not paryselloghi(i, 1) Is Nothing Then
                            aszdati = aszdati & paryselloghi(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parymarche Is Nothing Then
                        If Not parymarche(i, 1) Is Nothing Then
                            aszdati = aszdati & parymarche(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parymodelli Is Nothing Then
                        If Not parymodelli(i, 1) Is Nothing Then
                            aszdati = aszdati & parymodelli(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parydescrmodello Is Nothing Then
                        If Not parydescrmodello(i, 1) Is Nothing Then
                            aszdati = aszdati & parydescrmodello(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parymatricoli Is Nothing Then
                        If Not parymatricoli(i, 1) Is Nothing Then
                            ' The code closes the record without a separator, like the "NULL"
                            ' placeholder, since WriteLine supplies the line end.
                            aszdati = aszdati & parymatricoli(i, 1)
                        Else
                            aszdati = aszdati & "NULL"
                        End If
                    Else
                        aszdati = aszdati & "NULL"
                    End If
                    sw.WriteLine(aszdati)
                Next
                sw.Close()
                ret = True
            End If
        Catch ex As Exception
            If Not sw Is Nothing Then sw.Close()

        End Try

        exportdati = ret

    End Function

    ''' <summary>
    ''' Writes single-line apostrophe-separated rows of six fields (date, paryselloghi, parymarche,
    ''' parymodelli, parydescrmodello, parymatricoli) with no header and no pszxlr. It differs from
    ''' the nine-argument exportdaticsv by taking eight arguments, testing the date array for
    ''' Nothing and writing no header. Example: cells a to e with the parymodelli array Nothing give
    ''' &lt;date&gt;'a'b'NULL'd'e.
    ''' </summary>
    Private Shared Function exportdaticsv(ByRef pnrig As Integer, ByRef pszfile As String, ByRef parydata As Object(,), ByRef paryselloghi As Object(,), ByRef parymarche As Object(,), ByRef parymodelli As Object(,), ByRef parydescrmodello As Object(,), ByRef parymatricoli As Object(,)) As Boolean
        Dim ret As Boolean

        ret = False

        Dim aszdati As String = String.Empty
        Dim i As Integer
        Dim adata As Date
        Dim asz As String
        Dim sw As System.IO.StreamWriter

        Try
            ' The apostrophe goes only between fields; WriteLine ends the row.
            asz = "'"
            If reset_archivio(pszfile) Then
                sw = New System.IO.StreamWriter(pszfile)
                For i = 1 To pnrig
                    aszdati = String.Empty
                    ' If the whole date array is Nothing, "NULL" and today's date fill the first
                    ' field. An empty cell writes NULL in place of the date, so the row keeps its
                    ' six fields.
                    If Not parydata Is Nothing Then
                        If Not parydata(i, 1) Is Nothing Then
                            adata = CDate(parydata(i, 1))
                            aszdati = aszdati & adata.ToString("dd/MM/yyyy") & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & Today.ToString("dd/MM/yyyy") & asz
                    End If

                    If Not paryselloghi Is Nothing Then
                        If Not paryselloghi(i, 1) Is Nothing Then
                            aszdati = aszdati & paryselloghi(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parymarche Is Nothing Then
                        If Not parymarche(i, 1) Is Nothing Then
                            aszdati = aszdati & parymarche(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parymodelli Is Nothing Then
                        If Not parymodelli(i, 1) Is Nothing Then
                            aszdati = aszdati & parymodelli(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parydescrmodello Is Nothing Then
                        If Not parydescrmodello(i, 1) Is Nothing Then
                            aszdati = aszdati & parydescrmodello(i, 1) & asz
                        Else
                            aszdati = aszdati & "NULL" & asz
                        End If
                    Else
                        aszdati = aszdati & "NULL" & asz
                    End If

                    If Not parymatricoli Is Nothing Then
                        If Not parymatricoli(i, 1) Is Nothing Then
                            aszdati = aszdati & parymatricoli(i, 1)
                        Else
                            aszdati = aszdati & "NULL"
                        End If
                    Else
                        aszdati = aszdati & "NULL"
                    End If
                    sw.WriteLine(aszdati)
                Next
                sw.Close()
                ret = True
            End If
        Catch ex As Exception
            If Not sw Is Nothing Then sw.Close()

        End Try

        ' The result is copied from ret after the Try, so any exception raised in the loop leaves
        ' it False.
        exportdaticsv = ret

    End Function

End Class
