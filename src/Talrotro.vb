' A DataGridView that can write its rows to a delimited text file, and print or preview them
' through its own PrintDocument. Rows can be filtered by a Boolean array or by "OUI" in the first
' cell. Three entry points prepare shared state before a job starts: imprimergrilleavecparametrage
' uses stored INI settings or a settings dialog, imprimergrille prints the grid as it stands, and
' apercugrille previews it. That shared state is the source grid copycontparam, the column
' percentages in tabcol, linesPerPage, the font, and the reset counters ligneencours and
' numeropage. The PrintPage handler then calls a page renderer once per page until ligneencours
' passes the last row. When bordereauiris is set, the renderer groups rows into lots and prints
' subtotals for each lot.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports vb = Microsoft.VisualBasic

Public Class Talrotro
    Inherits DataGridView

    ''' <summary>
    ''' Page counter, reset to 0 by each entry point and raised at the start of each rendered page;
    ''' it feeds %page in titles and the first-row test of the lot renderer.
    ''' </summary>
    Private numeropage As Integer
    ''' <summary>
    ''' Row slots per page, overwritten by every entry point from the portrait or landscape count
    ''' minus UBound of the title, so 72 only applies before the first job.
    ''' </summary>
    Public linesPerPage As Integer = 72
    ''' <summary>
    ''' Index of the next grid row to render; it survives between PrintPage calls so each page
    ''' resumes where the last one stopped.
    ''' </summary>
    Private ligneencours As Long
    ''' <summary>
    ''' Title lines drawn at the top of every page; their upper bound is taken off the row slots of
    ''' each page.
    ''' </summary>
    Public fgtitre() As String
    ''' <summary>
    ''' Landscape request: imprimergrille reads and clears it, apercugrille reads it without
    ''' clearing, and imprimergrilleavecparametrage sets and clears it within one branch.
    ''' </summary>
    Public forcerpaysage As Boolean
    ''' <summary>
    ''' Row choice for export and print: every row, rows whose entry in tabsel is True, or rows
    ''' whose first cell equals "OUI".
    ''' </summary>
    Public Enum typeselectionexport
        exportertout = 1
        selectionsurtableau = 2
        selectionsurpremierecolonne = 3
    End Enum
    ''' <summary>
    ''' When True, pages go through imprimerunepageiris and every entry point resets the lot totals
    ''' below before the job.
    ''' </summary>
    Public bordereauiris As Boolean

    ''' <summary>
    ''' Running totals of the current lot, summed from cells 7, 8 and 9 of each printed row and
    ''' zeroed when the lot changes.
    ''' </summary>
    Private biris_monttotf As Double
    Private biris_monttotra As Double
    Private biris_monttotrc As Double

    ''' <summary>
    ''' Number of printed rows in the current lot; biris_anclot holds that lot's number, read from
    ''' column 1 after its last slash.
    ''' </summary>
    Private biris_nbfac As Integer
    Private biris_anclot As Integer

    ''' <summary>
    ''' Drawing position on the page; reset from the margin bounds at each page and moved down one
    ''' text height per drawn line.
    ''' </summary>
    Private xpage As Single
    Private ypage As Single
    Private wpen As Pen
    Private wfont As Font
    ''' <summary>
    ''' Left edge of the current column while a row is drawn, advanced by decalagecolonne per column
    ''' and reset to the left margin for each row.
    ''' </summary>
    Private deplagauche As Single
    ''' <summary>
    ''' Selection mode and array saved by the last entry point and read by the page renderers row by
    ''' row.
    ''' </summary>
    Private fgselection As typeselectionexport
    Private fgtabsel() As Boolean

    ''' <summary>
    ''' Each printed column's share of the usable page width as a whole percentage, filled before
    ''' the job and used by decalagecolonne and tronquealalargeur.
    ''' </summary>
    Private tabcol() As Integer
    ''' <summary>
    ''' Page estimate shown through %totalpages in titles.
    ''' </summary>
    Private totalpages As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub Set_Colwidth(col As Integer, largeur As Integer)
        Columns(col).Width = largeur
    End Sub
    ''' <summary>
    ''' Code 0 aligns the column left, 1 right; any other value leaves the alignment as it was.
    ''' </summary>
    Public Sub Set_Colalignment(col As Integer, alignement As Integer)
        Select Case alignement
            Case 0
                Columns(col).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            Case 1
                Columns(col).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End Select
    End Sub
    Public Function Get_Colwidth(col As Integer) As Integer
        Get_Colwidth = Columns(col).Width
    End Function
    ''' <summary>
    ''' Returns 1 on success, 0 for an empty grid, -1 when the file cannot be opened, -2 for a
    ''' missing or wrongly sized tabsel, -3 when first-column selection is asked but row 0's first
    ''' cell is not a checkbox.
    ''' </summary>
    Public Function exportergrille(fichiersortie As String, separateur As String, avecheader As Boolean, Optional selection As typeselectionexport = typeselectionexport.exportertout, Optional ByVal tabsel() As Boolean = Nothing) As Integer
        Dim j As Integer
        Dim i As Integer
        ' Local String that hides the Long field of the same name, so an export leaves the print
        ' position untouched.
        Dim ligneencours As String
        Dim selectionner As Boolean
        ligneencours = ""
        fgselection = selection
        fgtabsel = tabsel
        ' The array's upper bound must equal RowCount, so it holds RowCount + 1 entries: 10 rows
        ' need Dim tabsel(10). This check runs before the empty-grid test.
        If selection = typeselectionexport.selectionsurtableau Then
            If tabsel Is Nothing Then
                exportergrille = -2
                Exit Function
            Else
                If UBound(tabsel) <> RowCount Then
                    exportergrille = -2
                    Exit Function
                End If
            End If
        End If
        ' An empty grid returns 0 before the file is opened, so no file is created or overwritten.
        If Rows.Count = 0 Then
            exportergrille = 0
            Exit Function
        End If

        ' Only row 0's first cell is checked; the empty-grid test above guarantees that row
        ' exists.
        If selection = typeselectionexport.selectionsurpremierecolonne Then
            If Not TypeOf (Rows(0).Cells(0)) Is DataGridViewCheckBoxCell Then
                exportergrille = -3
                Exit Function
            End If

        End If


        Try
            ' File number 10 is fixed. The Finally below closes it, even when writing fails.
            FileOpen(10, fichiersortie, OpenMode.Output)
        Catch ex As Exception
            MsgBox("Impossible de créer le fichier de sortie : " & ex.Message)
            exportergrille = -1
            Exit Function
        End Try

        Try
            ' Header texts joined with the separator and no trailing one: three columns with ";"
            ' give "a;b;c".
            If avecheader Then
                For j = 0 To Columns.Count - 1
                    ligneencours &= Columns(j).HeaderText.ToString
                    If j < Columns.Count - 1 Then ligneencours &= separateur
                Next
                PrintLine(10, ligneencours)
            End If

            For i = 0 To Rows.Count - 1
                selectionner = True
                If selection = typeselectionexport.selectionsurtableau Then
                    If tabsel(i) = False Then
                        selectionner = False
                    End If
                ElseIf selection = typeselectionexport.selectionsurpremierecolonne Then
                    ' A row is written only when its first cell's value compares equal to the
                    ' string "OUI".
                    If Rows(i).Cells(0).Value <> "OUI" Then
                        selectionner = False
                    End If
                End If
                If selectionner Then
                    ligneencours = ""
                    For j = 0 To Columns.Count - 1
                        ' A DBNull cell adds nothing, but its separator is still written, so later
                        ' values keep their position: "a;;c".
                        If IsDBNull(Rows(i).Cells(j).Value) Then
                        Else
                            ligneencours &= Rows(i).Cells(j).Value
                        End If
                        If j < Columns.Count - 1 Then ligneencours &= separateur
                    Next
                    PrintLine(10, ligneencours)
                End If
            Next
        Finally
            FileClose(10)
        End Try
        ' Reached only when no exception escapes the loop; a write error leaves the function after
        ' the Finally has closed the file.
        exportergrille = 1
    End Function


    ''' <summary>
    ''' Fills parametat from the INI file parametat.pointini, section parametat.sectionini, each key
    ''' falling back to the matching argument, so both must be set before the call. modereset forces
    ''' conserverparam to False, which makes the caller show the settings dialog.
    ''' </summary>
    Public Sub chargerparametat(modeapercu As Boolean, lignesParPage As Integer, lignesParPagepaysage As Integer, police As String, taille As Single, modereset As Boolean)
        Dim res As Long
        Dim nbsupprimees As Integer
        Dim chaine As String = ""

        parametat.modeapercu = modeapercu

        parametat.lignesparpage = GetPrivateProfileInt(parametat.sectionini, "lignesparpage", lignesParPage, parametat.pointini)
        parametat.lignesparpagepaysage = GetPrivateProfileInt(parametat.sectionini, "lignesparpagepaysage", lignesParPagepaysage, parametat.pointini)
        If modereset Then
            parametat.conserverparam = False
        Else
            parametat.conserverparam = (GetPrivateProfileInt(parametat.sectionini, "conserverparam", 0, parametat.pointini) <> 0)
        End If
        parametat.margedroite = GetPrivateProfileInt(parametat.sectionini, "margedroite", 0, parametat.pointini)
        parametat.margegauche = GetPrivateProfileInt(parametat.sectionini, "margegauche", 0, parametat.pointini)
        parametat.margehaut = GetPrivateProfileInt(parametat.sectionini, "margehaut", 0, parametat.pointini)
        parametat.margebas = GetPrivateProfileInt(parametat.sectionini, "margebas", 0, parametat.pointini)
        parametat.positionformparam.top = GetPrivateProfileInt(parametat.sectionini, "formparamtop", 0, parametat.pointini)
        parametat.positionformparam.left = GetPrivateProfileInt(parametat.sectionini, "formparamleft", 0, parametat.pointini)
        parametat.positionformparam.width = GetPrivateProfileInt(parametat.sectionini, "formparamwidth", 603, parametat.pointini)
        parametat.positionformparam.height = GetPrivateProfileInt(parametat.sectionini, "formparamheight", 395, parametat.pointini)
        parametat.positionformajoutcolonne.top = GetPrivateProfileInt(parametat.sectionini, "formajoutcolonnetop", 0, parametat.pointini)
        parametat.positionformajoutcolonne.left = GetPrivateProfileInt(parametat.sectionini, "formajoutcolonneleft", 0, parametat.pointini)
        parametat.positionformajoutcolonne.width = GetPrivateProfileInt(parametat.sectionini, "formajoutcolonnewidth", 0, parametat.pointini)
        parametat.positionformajoutcolonne.height = GetPrivateProfileInt(parametat.sectionini, "formajoutcolonneheight", 0, parametat.pointini)
        parametat.paysage = (GetPrivateProfileInt(parametat.sectionini, "modepaysage", 0, parametat.pointini) <> 0)
        ' Buffer of 255 spaces; GetPrivateProfileString returns how many characters it copied, and
        ' Mid keeps only those.
        chaine = Space(255)
        res = GetPrivateProfileString(parametat.sectionini, "police", police, chaine, 255, parametat.pointini)
        parametat.police = Mid(chaine, 1, res)
        parametat.taille = GetPrivateProfileInt(parametat.sectionini, "taille", taille, parametat.pointini)
        ' The header size defaults to the body size just read.
        parametat.tailleentete = GetPrivateProfileInt(parametat.sectionini, "tailleentete", parametat.taille, parametat.pointini)
        chaine = Space(255)
        ' AfficherColonnes lists grid column indices in print order, separated by commas, e.g.
        ' "2,0,1".
        res = GetPrivateProfileString(parametat.sectionini, "AfficherColonnes", "", chaine, 255, parametat.pointini)
        If res > 0 Then
            Dim Tableaudechaines() As String
            Tableaudechaines = Split(Mid(chaine, 1, res), ",")
            Try
                ReDim parametat.tableaucolonnes(UBound(Tableaudechaines))
                For i As Long = 0 To UBound(Tableaudechaines)
                    ' One non-numeric entry throws and the whole list is replaced by every column
                    ' in grid order.
                    parametat.tableaucolonnes(i) = Int(Tableaudechaines(i))
                Next
            Catch ex As Exception
                ReDim parametat.tableaucolonnes(Columns.Count - 1)
                For i As Long = 0 To Columns.Count - 1
                    parametat.tableaucolonnes(i) = i
                Next
            End Try
            ' On duplicate columns the sub stops here, before the widths are loaded, so
            ' largeurcolonnes keeps whatever it held.
            If checkvaliditecolonnes(Nothing) > 0 Then
                MsgBox("Paramètres état incorrects colonnes en double : " & checkvaliditecolonnes(Nothing))
                Exit Sub
            End If
            ' Hidden columns number Columns.Count minus the printed count. With 5 columns and
            ' "0,2,4", UBound is 2, so 5 - 1 - 2 = 2 slots, filled with 1 and 3 in grid order.
            If Columns.Count - 1 - UBound(parametat.tableaucolonnes) > 0 Then
                ReDim parametat.tableaucolonnessupprimees(Columns.Count - 1 - UBound(parametat.tableaucolonnes) - 1)
                nbsupprimees = 0
                For i As Long = 0 To Columns.Count - 1
                    Dim trouve As Boolean
                    trouve = False
                    For j As Integer = 0 To UBound(parametat.tableaucolonnes)
                        If parametat.tableaucolonnes(j) = i Then
                            trouve = True
                        End If
                    Next
                    If trouve = False Then
                        parametat.tableaucolonnessupprimees(nbsupprimees) = i
                        nbsupprimees += 1
                    End If
                Next
            Else
                ' Every grid column is printed, so there is no hidden list.
                parametat.tableaucolonnessupprimees = Nothing
            End If
        Else
            ' No stored list: every column prints in grid order.
            ReDim parametat.tableaucolonnes(Columns.Count - 1)
            For i As Long = 0 To Columns.Count - 1
                parametat.tableaucolonnes(i) = i
            Next
            parametat.tableaucolonnessupprimees = Nothing
        End If

        If parametat.tableaucolonnes IsNot Nothing Then
            chaine = Space(255)
            ' LargeurColonnes holds widths separated by commas, matched by position to
            ' tableaucolonnes.
            res = GetPrivateProfileString(parametat.sectionini, "LargeurColonnes", "", chaine, 255, parametat.pointini)
            If res > 0 Then
                Dim Tableaudechaines() As String
                Tableaudechaines = Split(Mid(chaine, 1, res), ",")
                Try
                    ReDim parametat.largeurcolonnes(UBound(Tableaudechaines))
                    For i As Long = 0 To UBound(Tableaudechaines)
                        parametat.largeurcolonnes(i) = Int(Tableaudechaines(i))
                    Next
                Catch ex As Exception
                    ReDim parametat.largeurcolonnes(UBound(parametat.tableaucolonnes))
                    For i As Long = 0 To UBound(parametat.tableaucolonnes)
                        parametat.largeurcolonnes(i) = Columns(parametat.tableaucolonnes(i)).Width
                    Next
                End Try
                ' Widths are cut or extended to one entry per printed column. Extended entries
                ' take the width from this grid's column.
                If UBound(parametat.largeurcolonnes) = UBound(parametat.tableaucolonnes) Then

                ElseIf UBound(parametat.largeurcolonnes) > UBound(parametat.tableaucolonnes) Then
                    ReDim Preserve parametat.largeurcolonnes(UBound(parametat.tableaucolonnes))

                Else
                    res = UBound(parametat.largeurcolonnes)
                    ReDim Preserve parametat.largeurcolonnes(UBound(parametat.tableaucolonnes))
                    For i As Integer = res + 1 To UBound(parametat.tableaucolonnes)
                        parametat.largeurcolonnes(i) = Columns(parametat.tableaucolonnes(i)).Width
                    Next
                End If
            Else
                ' No stored widths: the current grid widths of the printed columns are used.
                ReDim parametat.largeurcolonnes(UBound(parametat.tableaucolonnes))
                For i As Integer = 0 To UBound(parametat.tableaucolonnes)
                    parametat.largeurcolonnes(i) = Columns(parametat.tableaucolonnes(i)).Width
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns -2 for a missing or wrongly sized tabsel; every other path leaves the default 0.
    ''' </summary>
    Public Function imprimergrilleavecparametrage(pointini As String, modeapercu As Boolean, Optional ByVal titre() As String = Nothing, Optional lignesParPage As Integer = 60, Optional ByVal lignesParPagepaysage As Integer = 45,
                                                  Optional police As String = "Arial", Optional taille As Single = 10, Optional selection As typeselectionexport = typeselectionexport.exportertout, Optional tabsel() As Boolean = Nothing, Optional modereset As Boolean = False) As Integer
        Dim resu As DialogResult
        Dim i As Integer
        Dim sectionmere As String = ""
        Dim col As Integer
        Dim larg As Integer

        ' The grid itself is kept as the source while copycontparam is replaced by a separate
        ' print copy.
        copyorigcontparam = Me
        col = copyorigcontparam.ColumnCount

        parametat.pointini = pointini
        ' Section name is the form name plus the grid name plus "Impressionparams", e.g.
        ' "Form1grille1Impressionparams". When the parent is not a Form, the grandparent's name is
        ' used.
        If TypeOf (Parent) Is Form Then
            sectionmere &= Parent.Name
        Else
            sectionmere &= Parent.Parent.Name
        End If

        sectionmere &= Name
        sectionmere &= "Impressionparams"
        parametat.sectionini = sectionmere

        chargerparametat(modeapercu, lignesParPage, lignesParPagepaysage, police, taille, modereset)

        dgvccparam = Columns()
        titreparam = titre
        parametat.titre = titre
        ' New empty grid used as the print source. When settings are kept it is filled right here;
        ' otherwise it is left to Formparam, and PrintPage stops at its row count.
        copycontparam = New Talrotro()
        If parametat.conserverparam Then
            copycontparam.Rows.Clear()
            copycontparam.Columns.Clear()
            ' Columns are added in tableaucolonnes order with the source's name and header text.
            For i = 0 To UBound(parametat.tableaucolonnes)
                copycontparam.Columns.Add(copyorigcontparam.Columns(parametat.tableaucolonnes(i)).Name, copyorigcontparam.Columns(parametat.tableaucolonnes(i)).HeaderText)
            Next
            For i = 0 To UBound(parametat.tableaucolonnes)
                copycontparam.Columns(i).Width = parametat.largeurcolonnes(i)
                ' The source column's DefaultCellStyle is assigned so its alignment reaches
                ' estaligneadroite.
                copycontparam.Columns(i).DefaultCellStyle = copyorigcontparam.Columns(parametat.tableaucolonnes(i)).DefaultCellStyle
            Next
            ' Every row is copied whatever the selection, so row indices match the source and
            ' tabsel or the "OUI" test still line up when rendering.
            For i = 0 To copyorigcontparam.RowCount - 1
                copycontparam.Rows.Add()
                For col = 0 To UBound(parametat.tableaucolonnes)
                    copycontparam(col, i).Value = copyorigcontparam(parametat.tableaucolonnes(col), i).Value
                Next
            Next
        Else
            Formparam.ShowDialog()
            ' The dialog may have changed the title held in parametat.titre.
            titre = parametat.titre
        End If
        ReDim tabcol(UBound(parametat.tableaucolonnes))
        larg = 0
        If bordereauiris Then
            biris_anclot = 0
            biris_monttotf = 0
            biris_monttotra = 0
            biris_monttotrc = 0
            biris_nbfac = 0
        End If

        ' Each width counts one extra unit: widths 100, 200 and 97 give larg 400, then tabcol 25,
        ' 50 and 24, with 24.25 rounded when stored as Integer.
        For col = 0 To UBound(parametat.tableaucolonnes)
            larg += parametat.largeurcolonnes(col) + 1
        Next
        For col = 0 To UBound(parametat.tableaucolonnes)
            tabcol(col) = (parametat.largeurcolonnes(col) * 100) / larg
        Next

        fgselection = selection
        fgtabsel = tabsel
        ' tabsel is checked against the print copy's row count, after the dialog has run.
        If selection = typeselectionexport.selectionsurtableau Then
            If tabsel Is Nothing Then
                imprimergrilleavecparametrage = -2
                Exit Function
            Else
                If UBound(tabsel) <> copycontparam.RowCount Then
                    imprimergrilleavecparametrage = -2
                    Exit Function
                End If
            End If
        End If
        ligneencours = 0
        numeropage = 0
        fgtitre = titre
        wfont = New Font(parametat.police, parametat.taille, FontStyle.Regular)
        wpen = Pens.Black
        col = 0
        ' Landscape sets both the preview document and the print dialog. Row slots are the
        ' landscape count minus UBound of the title: 45 with three title lines gives 43.
        If parametat.paysage Then
            forcerpaysage = True
            PrintPreviewDialogtalrotro.Document.DefaultPageSettings.Landscape = True
            PrintDialogtalrotro.PrinterSettings.DefaultPageSettings.Landscape = True
            If fgtitre Is Nothing Then
                linesPerPage = parametat.lignesparpagepaysage
            Else
                linesPerPage = parametat.lignesparpagepaysage - UBound(fgtitre)
            End If
            forcerpaysage = False
        Else
            PrintPreviewDialogtalrotro.Document.DefaultPageSettings.Landscape = False
            PrintDialogtalrotro.PrinterSettings.DefaultPageSettings.Landscape = False
            If fgtitre Is Nothing Then
                linesPerPage = parametat.lignesparpage
            Else
                linesPerPage = parametat.lignesparpage - UBound(fgtitre)
            End If
        End If
        ' Whole pages plus one, from this grid's rows: 100 rows at 58 slots give Truncate(1.72) +
        ' 1 = 2.
        totalpages = Math.Truncate(RowCount / linesPerPage) + 1
        ' Margins are in hundredths of an inch: a stored 1 gives 1000 / 25.4 = 39.37, stored as
        ' 39, about one centimetre.
        PrintPreviewDialogtalrotro.Document.DefaultPageSettings.Margins.Top = ((parametat.margehaut * 1000) / 25.4)
        PrintPreviewDialogtalrotro.Document.DefaultPageSettings.Margins.Bottom = ((parametat.margebas * 1000) / 25.4)
        PrintPreviewDialogtalrotro.Document.DefaultPageSettings.Margins.Left = ((parametat.margegauche * 1000) / 25.4)
        PrintPreviewDialogtalrotro.Document.DefaultPageSettings.Margins.Right = ((parametat.margedroite * 1000) / 25.4)


        ' PrintPreviewDialogtalrotro.Document is PrintDocumenttalrotro (set in
        ' InitializeComponent), so these lines set the same margins as the four above.
        PrintDocumenttalrotro.DefaultPageSettings.Margins.Top = ((parametat.margehaut * 1000) / 25.4)
        PrintDocumenttalrotro.DefaultPageSettings.Margins.Bottom = ((parametat.margebas * 1000) / 25.4)
        PrintDocumenttalrotro.DefaultPageSettings.Margins.Left = ((parametat.margegauche * 1000) / 25.4)
        PrintDocumenttalrotro.DefaultPageSettings.Margins.Right = ((parametat.margedroite * 1000) / 25.4)

        ' Preview mode shows the preview dialog; otherwise the print dialog runs and Cancel prints
        ' nothing.
        If parametat.modeapercu Then
            PrintPreviewDialogtalrotro.ShowDialog()
        Else
            resu = PrintDialogtalrotro.ShowDialog
            If resu <> Windows.Forms.DialogResult.Cancel Then
                ' The orientation picked in the dialog is copied onto the document before
                ' printing.
                PrintDocumenttalrotro.DefaultPageSettings.Landscape = PrintDialogtalrotro.PrinterSettings.DefaultPageSettings.Landscape
                ' Mono's preview leaves its own controller on the document; the printer needs the
                ' standard one.
                PrintDocumenttalrotro.PrintController = New Printing.StandardPrintController()
                PrintDocumenttalrotro.Print()
            End If
        End If
    End Function
    ''' <summary>
    ''' Prints the grid itself with its on-screen widths and the given font. Returns -2 for a
    ''' missing or wrongly sized tabsel, otherwise 0.
    ''' </summary>
    Public Function imprimergrille(Optional ByVal titre() As String = Nothing, Optional lignesParPage As Integer = 60, Optional ByVal lignesParPagepaysage As Integer = 45, Optional police As String = "Arial", Optional taille As Single = 10, Optional selection As typeselectionexport = typeselectionexport.exportertout, Optional ByVal tabsel() As Boolean = Nothing) As Integer
        Dim resu As DialogResult
        Dim larg As Integer = 0
        Dim i As Integer
        copycontparam = Me
        ' One slot more than the column count; only the first Columns.Count entries are filled and
        ' read.
        ReDim tabcol(copycontparam.Columns.Count)


        copycontparam = Me
        If bordereauiris Then
            biris_anclot = 0
            biris_monttotf = 0
            biris_monttotra = 0
            biris_monttotrc = 0
            biris_nbfac = 0
        End If

        ' Width sum with one extra unit per column: widths 150 and 250 in a control 500 wide give
        ' larg 402 and tabcol 37 and 62. When larg exceeds the control's width, that width is the
        ' divisor instead.
        For i = 0 To copycontparam.Columns.Count - 1
            larg += copycontparam.Columns(i).Width + 1
        Next
        If larg > copycontparam.Width Then larg = Me.Width
        For i = 0 To copycontparam.Columns.Count - 1
            tabcol(i) = (copycontparam.Columns(i).Width * 100) / larg
        Next


        fgselection = selection
        fgtabsel = tabsel
        If selection = typeselectionexport.selectionsurtableau Then
            If tabsel Is Nothing Then
                imprimergrille = -2
                Exit Function
            Else
                If UBound(tabsel) <> copycontparam.RowCount Then
                    imprimergrille = -2
                    Exit Function
                End If
            End If
        End If
        ligneencours = 0
        numeropage = 0
        fgtitre = titre
        wfont = New Font(police, taille, FontStyle.Regular)
        wpen = Pens.Black
        i = 0
        ' forcerpaysage only presets the dialog to landscape once; clearing it means the next call
        ' starts from the dialog's own setting.
        If forcerpaysage Then
            PrintDialogtalrotro.PrinterSettings.DefaultPageSettings.Landscape = True
            forcerpaysage = False
        End If
        resu = PrintDialogtalrotro.ShowDialog
        If resu <> Windows.Forms.DialogResult.Cancel Then
            PrintDocumenttalrotro.DefaultPageSettings.Landscape = PrintDialogtalrotro.PrinterSettings.DefaultPageSettings.Landscape
            ' Row slots are chosen only after the dialog closes, from the orientation the user
            ' picked.
            If Not PrintDialogtalrotro.PrinterSettings.DefaultPageSettings.Landscape Then
                If fgtitre Is Nothing Then
                    linesPerPage = lignesParPage
                Else
                    linesPerPage = lignesParPage - UBound(fgtitre)
                End If
            Else

                If fgtitre Is Nothing Then
                    linesPerPage = lignesParPagepaysage
                Else
                    linesPerPage = lignesParPagepaysage - UBound(fgtitre)
                End If
            End If
            ' Page estimate from the same grid that will be printed, e.g. 120 rows at 45 slots
            ' give 2 + 1 = 3.
            totalpages = Math.Truncate(copycontparam.RowCount / linesPerPage) + 1
            PrintDocumenttalrotro.PrintController = New Printing.StandardPrintController()
            PrintDocumenttalrotro.Print()
        End If
    End Function
    ''' <summary>
    ''' Previews the grid itself with its on-screen widths and the given font; there is no selection
    ''' argument, and the function returns 0.
    ''' </summary>
    Public Function apercugrille(Optional ByVal titre() As String = Nothing, Optional lignesParPage As Integer = 60, Optional lignesParPagepaysage As Integer = 45, Optional police As String = "Arial", Optional taille As Single = 10) As Integer

        copycontparam = Me
        ReDim tabcol(copycontparam.Columns.Count)
        If bordereauiris Then
            biris_anclot = 0
            biris_monttotf = 0
            biris_monttotra = 0
            biris_monttotrc = 0
            biris_nbfac = 0
        End If

        titreparam = titre
        Dim larg As Integer = 0
        ' Same width sum and cap as imprimergrille.
        For i As Integer = 0 To copycontparam.Columns.Count - 1
            larg += copycontparam.Columns(i).Width + 1
        Next
        If larg > Width Then larg = Me.Width
        For i As Integer = 0 To Columns.Count - 1
            tabcol(i) = (copycontparam.Columns(i).Width * 100) / larg
        Next
        ligneencours = 0
        numeropage = 0
        fgtitre = titre
        wfont = New Font(police, taille, FontStyle.Regular)
        wpen = Pens.Black
        ' The preview shows every row. Orientation comes only from forcerpaysage, which is not
        ' cleared here.
        fgselection = typeselectionexport.exportertout
        PrintDocumenttalrotro.DefaultPageSettings.Landscape = forcerpaysage
        If Not forcerpaysage Then
            If fgtitre Is Nothing Then
                linesPerPage = lignesParPage
            Else
                linesPerPage = lignesParPage - UBound(fgtitre)
            End If
        Else

            If fgtitre Is Nothing Then
                linesPerPage = lignesParPagepaysage
            Else
                linesPerPage = lignesParPagepaysage - UBound(fgtitre)
            End If
        End If
        totalpages = Math.Truncate(copycontparam.RowCount / linesPerPage) + 1
        ' The preview renders through the PrintPage handler, which is why every field above is set
        ' before the dialog opens.
        PrintPreviewDialogtalrotro.ShowDialog()

    End Function
    ''' <summary>
    ''' Draws the title lines and then the column headers at the top of a page, moving ypage down
    ''' after each line.
    ''' </summary>
    Private Sub imprimerentete(e As System.Drawing.Printing.PrintPageEventArgs, titre() As String)
        Dim i As Integer
        Dim nouveautexte As String
        Dim wfontentete As Font
        ' While parametat.pointini is Nothing, headers use a regular copy of the body font; once
        ' set, they use bold at tailleentete.
        If parametat.pointini Is Nothing Then
            wfontentete = New Font(wfont, FontStyle.Regular)
        Else
            wfontentete = New Font(wfont.FontFamily, parametat.tailleentete, FontStyle.Bold)
        End If
        If titre IsNot Nothing Then
            For i = 0 To UBound(titre)
                ' Nothing entries are skipped and take no vertical space.
                If titre(i) IsNot Nothing Then
                    ' %datell is replaced before %datel, and %datel before %date, because each
                    ' shorter marker is a prefix of the longer ones. Replacing %date first would
                    ' leave a stray "l" after the date.
                    nouveautexte = Replace(titre(i), "%page", Format(numeropage, "#####"))
                    nouveautexte = Replace(nouveautexte, "%datell", Format(Now, "dddd d MMMM yyyy"))
                    nouveautexte = Replace(nouveautexte, "%datel", Format(Now, "dd MMMM yyyy"))
                    nouveautexte = Replace(nouveautexte, "%date", Format(Now, "dd/MM/yyyy"))
                    nouveautexte = Replace(nouveautexte, "%totalpages", Format(totalpages, "#####"))
                    e.Graphics.DrawString(nouveautexte, wfontentete, wpen.Brush, xpage, ypage)
                    ypage += e.Graphics.MeasureString("X", wfontentete).Height
                End If
            Next
        End If
        ' Visibility is read from this grid, but the header texts come from copycontparam, which
        ' may be a reordered copy.
        If ColumnHeadersVisible Then
            ' Each header starts at its column's left edge, found by adding the widths of the
            ' columns before it.
            deplagauche = e.MarginBounds.Left / 15
            For i = 0 To copycontparam.ColumnCount - 1
                xpage = deplagauche
                e.Graphics.DrawString(tronquealalargeur(copycontparam.Columns(i).HeaderText, i, e), wfontentete, wpen.Brush, xpage, ypage)
                deplagauche += decalagecolonne(i, e)
            Next
            ypage += e.Graphics.MeasureString("X", wfontentete).Height
        End If
        ' A new header font is built on every page, so it is disposed each time.
        wfontentete.Dispose()

    End Sub
    ''' <summary>
    ''' Renders one page from ligneencours until the row slots or the rows run out, leaving
    ''' ligneencours at the first row of the next page.
    ''' </summary>
    Private Sub imprimerunepage(e As System.Drawing.Printing.PrintPageEventArgs)
        Dim i As Integer
        Dim ligneimprimee As Integer = 0
        Dim retenue As Boolean

        ' Margin bounds are divided by 15: a left bound of 100 puts x at 6.67.
        xpage = e.MarginBounds.Left / 15
        ypage = e.MarginBounds.Top / 15
        numeropage += 1
        If fgtitre IsNot Nothing Then
            imprimerentete(e, fgtitre)
            ' Title lines use up row slots before any grid row is drawn.
            ligneimprimee += UBound(fgtitre)
        End If
        deplagauche = e.MarginBounds.Left / 15
        Do While (ligneimprimee < linesPerPage) And (ligneencours < copycontparam.Rows.Count)
            ' Rows left out by the selection still count toward ligneimprimee. They do not move
            ' ypage down, so the printed rows follow one another.
            retenue = True
            If fgselection = typeselectionexport.selectionsurtableau Then
                If fgtabsel(ligneencours) = False Then
                    retenue = False
                End If
            ElseIf fgselection = typeselectionexport.selectionsurpremierecolonne Then
                If Not copycontparam.Rows(ligneencours).Cells(0).Value = "OUI" Then
                    retenue = False
                End If
            End If
            If retenue Then
                ' The column edge advances even for DBNull cells, so empty cells keep later
                ' columns in place.
                For i = 0 To copycontparam.ColumnCount - 1
                    If Not IsDBNull(copycontparam.Rows(ligneencours).Cells(i).Value) Then
                        ' Right-aligned text ends 10 units before the column's right edge; other
                        ' text starts at the left edge.
                        If estaligneadroite(ligneencours, i) Then
                            xpage = deplagauche + decalagecolonne(i, e) - e.Graphics.MeasureString(tronquealalargeur(Trim(copycontparam.Rows(ligneencours).Cells(i).Value), i, e), wfont).Width - 10
                            e.Graphics.DrawString(tronquealalargeur(Trim(copycontparam.Rows(ligneencours).Cells(i).Value), i, e), wfont, wpen.Brush, xpage, ypage)
                        Else
                            xpage = deplagauche
                            e.Graphics.DrawString(tronquealalargeur(Trim(copycontparam.Rows(ligneencours).Cells(i).Value), i, e), wfont, wpen.Brush, xpage, ypage)
                        End If
                    End If
                    deplagauche += decalagecolonne(i, e)
                Next
                ypage += e.Graphics.MeasureString("X", wfont).Height
            End If
            ligneencours += 1
            ligneimprimee += 1
            deplagauche = e.MarginBounds.Left / 15
        Loop
    End Sub
    ''' <summary>
    ''' Like imprimerunepage, but rows are grouped into lots by the number after the last slash in
    ''' column 1, e.g. "12/45" gives lot 45, and a summary line is printed at each lot change.
    ''' </summary>
    Private Sub imprimerunepageiris(e As System.Drawing.Printing.PrintPageEventArgs)
        Dim i As Integer
        Dim ligneimprimee As Integer = 0
        Dim retenue As Boolean

        xpage = e.MarginBounds.Left / 15
        ypage = e.MarginBounds.Top / 15
        numeropage += 1
        If fgtitre IsNot Nothing Then
            imprimerentete(e, fgtitre)
            ligneimprimee += UBound(fgtitre)
        End If
        deplagauche = e.MarginBounds.Left / 15
        Do While (ligneimprimee < linesPerPage) And (ligneencours < copycontparam.Rows.Count)
            retenue = True
            If fgselection = typeselectionexport.selectionsurtableau Then
                If fgtabsel(ligneencours) = False Then
                    retenue = False
                End If
            ElseIf fgselection = typeselectionexport.selectionsurpremierecolonne Then
                If Not copycontparam.Rows(ligneencours).Cells(0).Value = "OUI" Then
                    retenue = False
                End If
            End If
            If bordereauiris Then
                ' The very first row seeds the current lot, even if it is not selected, so the
                ' first retained row does not trigger an empty summary.
                If numeropage = 1 And ligneencours = 0 Then
                    biris_anclot = Val(apresslash(copycontparam.Rows(ligneencours).Cells(1).Value))
                End If
            End If
            If retenue Then
                ' On a lot change the summary is printed and the totals are reset, then the page
                ' ends without advancing ligneencours. The row that opens the new lot therefore
                ' prints first on the next page, and each lot starts on a fresh page.
                If biris_anclot <> Val(apresslash(copycontparam.Rows(ligneencours).Cells(1).Value)) Then
                    imprimeligne("", e)
                    imprimeligne("Lot : " & Format(biris_anclot, "####0") & " Nombre de factures : " & Format(biris_nbfac, "##0") & " Total facturation : " & Format(biris_monttotf, "####0.00") & " Total remboursement AMO: " & Format(biris_monttotra, "####0.00") & " Total remboursement Comp: " & Format(biris_monttotrc, "####0.00"), e)
                    imprimeligne("", e)
                    biris_anclot = Val(apresslash(copycontparam.Rows(ligneencours).Cells(1).Value))
                    biris_monttotf = 0
                    biris_monttotra = 0
                    biris_monttotrc = 0
                    biris_nbfac = 0
                    Exit Sub
                End If
                For i = 0 To copycontparam.ColumnCount - 1
                    If Not IsDBNull(copycontparam.Rows(ligneencours).Cells(i).Value) Then
                        If estaligneadroite(ligneencours, i) Then
                            xpage = deplagauche + decalagecolonne(i, e) - e.Graphics.MeasureString(tronquealalargeur(Trim(copycontparam.Rows(ligneencours).Cells(i).Value), i, e), wfont).Width - 10
                            e.Graphics.DrawString(tronquealalargeur(Trim(copycontparam.Rows(ligneencours).Cells(i).Value), i, e), wfont, wpen.Brush, xpage, ypage)
                        Else
                            xpage = deplagauche
                            e.Graphics.DrawString(tronquealalargeur(Trim(copycontparam.Rows(ligneencours).Cells(i).Value), i, e), wfont, wpen.Brush, xpage, ypage)
                        End If
                    End If
                    deplagauche += decalagecolonne(i, e)
                Next
                ' Only retained rows add to the count and to the totals of cells 7, 8 and 9.
                biris_nbfac += 1
                biris_monttotf += copycontparam.Rows(ligneencours).Cells(7).Value
                biris_monttotra += copycontparam.Rows(ligneencours).Cells(8).Value
                biris_monttotrc += copycontparam.Rows(ligneencours).Cells(9).Value
                ypage += e.Graphics.MeasureString("X", wfont).Height
            End If
            ligneencours += 1
            ligneimprimee += 1
            deplagauche = e.MarginBounds.Left / 15
        Loop
        ' The final lot's summary is printed only on the page where the last row was passed.
        If ligneencours = copycontparam.RowCount Then
            imprimeligne("", e)
            imprimeligne("Lot : " & Format(biris_anclot, "####0") & " Nombre de factures : " & Format(biris_nbfac, "##0") & " Total facturation : " & Format(biris_monttotf, "####0.00") & " Total remboursement AMO: " & Format(biris_monttotra, "####0.00") & " Total remboursement Comp: " & Format(biris_monttotrc, "####0.00"), e)
            imprimeligne("", e)
        End If
    End Sub
    ''' <summary>
    ''' Draws one free-text line at the current column edge and moves down one line; these lines do
    ''' not use row slots.
    ''' </summary>
    Private Sub imprimeligne(texte As String, e As System.Drawing.Printing.PrintPageEventArgs)
        xpage = deplagauche
        e.Graphics.DrawString(texte, wfont, wpen.Brush, xpage, ypage)
        ypage += e.Graphics.MeasureString("X", wfont).Height
    End Sub

    ''' <summary>
    ''' Builds the text one character at a time. Before each character it measures what it has so
    ''' far; once that width plus 10 reaches the column's width on paper, it appends ".." and stops.
    ''' Empty input returns "".
    ''' </summary>
    Private Function tronquealalargeur(ByVal texteentree As String, colonne As Short, e As System.Drawing.Printing.PrintPageEventArgs) As String
        Dim largeur As Single = 0
        Dim posit As Integer
        Dim texteresultat As String = ""

        For posit = 1 To Len(texteentree)
            largeur = e.Graphics.MeasureString(texteresultat, wfont).Width

            ' Same width expression as decalagecolonne, but not rounded to Integer.
            If (largeur + 10) >= ((e.PageBounds.Width - (2 * e.MarginBounds.Left) / 15) * tabcol(colonne)) / 100 Then
                texteresultat &= ".."
                Exit For
            End If

            texteresultat &= Mid(texteentree, posit, 1)
        Next
        largeur = e.Graphics.MeasureString(texteresultat, wfont).Width
        Return texteresultat
    End Function

    ''' <summary>
    ''' Reads the cell's InheritedStyle, so a column DefaultCellStyle counts. Top, middle or bottom
    ''' right alignment is true; centre counts as left.
    ''' </summary>
    Private Function estaligneadroite(ligne As Integer, colonne As Integer) As Boolean
        estaligneadroite = False

        If copycontparam.Rows(ligne).Cells(colonne).InheritedStyle.Alignment = DataGridViewContentAlignment.MiddleRight Or
        copycontparam.Rows(ligne).Cells(colonne).InheritedStyle.Alignment = DataGridViewContentAlignment.TopRight Or
        copycontparam.Rows(ligne).Cells(colonne).InheritedStyle.Alignment = DataGridViewContentAlignment.BottomRight Then

            estaligneadroite = True
        End If

    End Function

    ''' <summary>
    ''' Column width on paper: page width minus twice the left margin divided by 15, times tabcol
    ''' percent. PageBounds.Width 850, MarginBounds.Left 100 and tabcol 25 give 836.67 × 25 / 100 =
    ''' 209.17, returned as 209.
    ''' </summary>
    Private Function decalagecolonne(colonne As Short, e As System.Drawing.Printing.PrintPageEventArgs) As Integer
        decalagecolonne = (((e.PageBounds.Width - (2 * e.MarginBounds.Left) / 15) * tabcol(colonne)) / 100)

    End Function

    ''' <summary>
    ''' Each page is drawn by the lot renderer when bordereauiris is set, else by the plain one.
    ''' </summary>
    Private Sub PrintDocumenttalrotro_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocumenttalrotro.PrintPage
        If bordereauiris Then
            imprimerunepageiris(e)
        Else
            imprimerunepage(e)
        End If
        ' The job ends when ligneencours reaches Me.RowCount, or the rows of copycontparam when it
        ' holds fewer, as the empty copy left by a settings dialog closed without OK.
        If ligneencours >= Me.RowCount Or ligneencours >= copycontparam.RowCount Then
            e.HasMorePages = False
        Else
            e.HasMorePages = True
        End If

    End Sub

    ''' <summary>
    ''' Returns the text after the last slash: "12/3/45" gives "45", text with no slash is returned
    ''' whole, and "12/" gives "".
    ''' </summary>
    Public Function apresslash(entree As String) As String
        Dim position As Long

        If entree = "" Then
            apresslash = ""
            Exit Function
        End If

        position = InStrRev(entree, "/")
        If position > 0 Then
            apresslash = Mid(entree, position + 1, Len(entree) - position)
        Else
            apresslash = entree
        End If

    End Function

End Class
