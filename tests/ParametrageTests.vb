Imports System.Reflection
Imports Talrotro

Public Class ParametrageTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own ini file path.
    ''' </summary>
    Private ReadOnly ini As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".ini")
    ''' <summary>
    ''' The ini must open with this section line: the form name FormTest and the grid name Grille
    ''' set by the Grille helper, followed by Impressionparams.
    ''' </summary>
    Private Const Section = "[FormTestGrilleImpressionparams]"

    Private Function Comptes() As Global.Talrotro.Talrotro
        Dim g = Grille({"Code", "Nom", "Montant"}, {"1", "Alpha", "10"}, {"2", "Beta", "20"}, {"3", "Gamma", "30"})
        ' Three distinct widths make the place of each width in LargeurColonnes checkable.
        g.Set_Colwidth(0, 50) : g.Set_Colwidth(1, 80) : g.Set_Colwidth(2, 200)
        Return g
    End Function

    ''' <summary>Right-click on the header of the column at Index colonne, then "Supprimer la colonne"; a step answers its message box.</summary>
    Private Sub Supprimer(dialogue As Formparam, colonne As Integer)
        ' The handler removes the column whose Index in the dialog's grid is held in the module
        ' field colonneencours, and it gets Nothing as its sender.
        colonneencours = colonne
        dialogue.Talrotroparam_SupprimerColonne(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Drags the column at Index colonne to the end: mouse down, move, mouse up. Mono's grid takes a
    ''' DisplayIndex past the last as the end, and raises ColumnDisplayIndexChanged for the moved
    ''' column only, so the test raises it for every column, as .NET does for each one it shifts.
    ''' </summary>
    Private Sub GlisserALaFin(grille As DataGridView, colonne As Integer)
        ' Calls the protected On* methods of DataGridView through reflection, since they cannot be
        ' reached from outside.
        Dim lever = Sub(nom As String, args As EventArgs) GetType(DataGridView).GetMethod(nom, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grille, {args})
        Dim souris As New DataGridViewCellMouseEventArgs(colonne, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        ' The move sits between mouse down and mouse up, as it does in a drag by the user.
        lever("OnCellMouseDown", souris)
        grille.Columns(colonne).DisplayIndex = grille.Columns.Count
        For Each c As DataGridViewColumn In grille.Columns
            lever("OnColumnDisplayIndexChanged", New DataGridViewColumnEventArgs(c))
        Next
        lever("OnCellMouseUp", souris)
    End Sub

    ''' <summary>Checks the rows of the "Ajouter une colonne" dialog, then OK.</summary>
    Private Function Ajouter(ParamArray lignes() As Integer) As Action(Of Form)
        Return Sub(d)
                   Dim ajout = CType(d, Formajoutcolonne)
                   For Each ligne In lignes
                       ' Column 0 of the dialog's grid is the check box, and its rows follow the
                       ' order in which the columns were removed.
                       ajout.Talrotro1.Item(0, ligne).Value = True
                   Next
                   ajout.BtOK.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub Premiere_impression_ecrit_toutes_les_colonnes()
        Dim g = Comptes()
        ' The first OK answers the parameter dialog and the second answers the print dialog.
        Dim texte = Imprimer(Sub() g.imprimergrilleavecparametrage(ini, False, {"Titre"}), AddressOf Valider, AddressOf Valider)
        Assert.Equal({"Titre", "Code Nom Montant", "1 Alpha 10", "2 Beta 20", "3 Gamma 30"}, Lignes(texte).Take(5))
        Dim lignesIni = File.ReadAllLines(ini)
        Assert.Equal(Section, lignesIni(0))
        ' With no ini yet, every column is written in grid order with its current width.
        Assert.Contains("AfficherColonnes=0,1,2", lignesIni)
        Assert.Contains("LargeurColonnes=50,80,200", lignesIni)
    End Sub

    <Fact>
    Public Sub Conserver_saute_le_dialogue_et_modereset_le_rend()
        Dim g = Comptes()
        ' conserverparam=-1 is VB's True as a number, and the ini keeps only Montant, then Code.
        File.WriteAllText(ini, Section & vbLf & "AfficherColonnes=2,0" & vbLf & "LargeurColonnes=80,50" & vbLf & "conserverparam=-1" & vbLf)
        ' Only the print dialog opens.
        Dim texte = Imprimer(Sub() g.imprimergrilleavecparametrage(ini, False, {"Titre"}), AddressOf Valider)
        Assert.Equal({"Titre", "Montant Code", "10 1", "20 2", "30 3"}, Lignes(texte).Take(5))

        Dim dialogue As Form = Nothing
        ' modereset makes the parameter dialog open again; its OK leads to the preview, which
        ' Fermer closes.
        Repondre(Sub() g.imprimergrilleavecparametrage(ini, True, {"Titre"}, modereset:=True),
                 Sub(d)
                     dialogue = d
                     Valider(d)
                 End Sub, AddressOf Fermer)
        Assert.IsType(Of Formparam)(dialogue)

        ' Closed without OK, the dialog leaves an empty copy: the preview ends after one page. The
        ' handler stops a job that would not end at its fifth page.
        Dim pages = 0
        AddHandler g.PrintDocumenttalrotro.PrintPage, Sub(s, e)
                                                          pages += 1
                                                          If pages = 5 Then e.HasMorePages = False
                                                      End Sub
        ' Fermer closes the parameter dialog without OK, then Photographier draws the preview and
        ' closes it.
        Repondre(Sub() g.imprimergrilleavecparametrage(ini, True), AddressOf Fermer, AddressOf Photographier)
        Assert.Equal(1, pages)
    End Sub

    <Fact>
    Public Sub Paysage_puis_portrait()
        Dim g = Comptes()
        Dim paysage As New List(Of Boolean)
        AddHandler g.PrintDocumenttalrotro.PrintPage, Sub(s, e) paysage.Add(e.PageSettings.Landscape)
        ' Each run's preview adds one entry, and its Landscape value matches the box checked.
        For Each choix In {True, False}
            Repondre(Sub() g.imprimergrilleavecparametrage(ini, True),
                     Sub(d)
                         CType(d, Formparam).Checkpaysage.Checked = choix
                         Valider(d)
                     End Sub, AddressOf Photographier)
        Next
        Assert.Equal({True, False}, paysage)
    End Sub

    <Fact>
    Public Sub Dialogue_titre_colonnes_retirees_puis_rajoutees()
        Dim g = Grille({"A", "B", "C", "D"}, {"a1", "b1", "c1", "d1"})
        For Each largeur In {(0, 40), (1, 160), (2, 200), (3, 60)}
            g.Set_Colwidth(largeur.Item1, largeur.Item2)
        Next
        Dim listees As String() = Nothing
        Dim texte = Imprimer(
            Sub() g.imprimergrilleavecparametrage(ini, False, {"Titre 1", "Titre 2"}),
            Sub(d)
                Dim dialogue = CType(d, Formparam)
                dialogue.TextBoxparam.Text = "Nouveau 1" & vbCrLf & "Nouveau 2"
                ' Each removal takes the Index in the dialog's current grid: 1 is B of A B C D,
                ' then 2 is D of A C D, then 1 is C of A C; the three Valider steps after this one
                ' answer the three message boxes.
                Supprimer(dialogue, 1)
                Supprimer(dialogue, 2)
                Supprimer(dialogue, 1)
                Assert.Equal({0}, parametat.tableaucolonnes)
                Assert.Equal({1, 3, 2}, parametat.tableaucolonnessupprimees)
                ' C alone: its row lies past the columns shown.
                dialogue.Talrotroparam_AjouterColonne(Nothing, EventArgs.Empty)
                ' Re-adding C puts it after A and brings back its width of 200 with it.
                Assert.Equal({0, 2}, parametat.tableaucolonnes)
                Assert.Equal({40, 200}, parametat.largeurcolonnes)
                Assert.Equal({1, 3}, parametat.tableaucolonnessupprimees)
                Supprimer(dialogue, 1)
                ' B and D, C left after them.
                dialogue.Talrotroparam_AjouterColonne(Nothing, EventArgs.Empty)
                Assert.Equal({0, 1, 3}, parametat.tableaucolonnes)
                Assert.Equal({40, 160, 60}, parametat.largeurcolonnes)
                Assert.Equal({2}, parametat.tableaucolonnessupprimees)
                ' One removed column left: the command still opens the dialog.
                dialogue.Talrotroparam_AjouterColonne(Nothing, EventArgs.Empty)
                ' The last re-add empties the list of removed columns, leaving it Nothing rather
                ' than an empty array.
                Assert.Null(parametat.tableaucolonnessupprimees)
                Valider(dialogue)
            End Sub,
            AddressOf Valider, AddressOf Valider, AddressOf Valider,
            Sub(d)
                ' The dialog lists the removed columns in the order they were removed: B, D, C.
                listees = CType(d, Formajoutcolonne).Talrotro1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
                Ajouter(2)(d)
            End Sub,
            AddressOf Valider, Ajouter(0, 1), Ajouter(0), AddressOf Valider)
        Assert.Equal({"B", "D", "C"}, listees)
        ' The two lines of TextBoxparam replace both titles, and C prints last, where it was
        ' re-added.
        Assert.Equal({"Nouveau 1", "Nouveau 2", "A B D C", "a1 b1 d1 c1"}, Lignes(texte).Take(4))
        Dim lignesIni = File.ReadAllLines(ini)
        Assert.Contains("AfficherColonnes=0,1,3,2", lignesIni)
        ' Each width follows its column, so C's 200 moves to the end with it.
        Assert.Contains("LargeurColonnes=40,160,60,200", lignesIni)
    End Sub

    <Fact>
    Public Sub Reordonner_et_supprimer_suivent_l_ordre_affiche()
        Dim g = Grille({"A", "B", "C", "D"}, {"a1", "b1", "c1", "d1"})
        For i = 0 To 3
            ' Widths of 60, 70, 80 and 90 for A to D let LargeurColonnes show which columns
            ' survive.
            g.Set_Colwidth(i, 60 + 10 * i)
        Next
        Repondre(
            Sub() g.imprimergrilleavecparametrage(ini, True),
            Sub(d)
                Dim dialogue = CType(d, Formparam)
                ' Removes B, which leaves A C D in the dialog.
                Supprimer(dialogue, 1)
                ' A C D: A dragged to the end.
                GlisserALaFin(dialogue.Talrotroparam, 0)
                Assert.Equal({2, 3, 0}, parametat.tableaucolonnes)
                ' A, still at Index 0, shows last.
                Supprimer(dialogue, 0)
                ' C and D keep their order, and the removed columns are listed with the newest
                ' last.
                Assert.Equal({2, 3}, parametat.tableaucolonnes)
                Assert.Equal({1, 0}, parametat.tableaucolonnessupprimees)
                ' C D: C dragged to the end, and no reload follows.
                GlisserALaFin(dialogue.Talrotroparam, 0)
                Valider(dialogue)
            End Sub,
            AddressOf Valider, AddressOf Valider, AddressOf Photographier)
        Dim lignesIni = File.ReadAllLines(ini)
        ' After A is removed the dialog shows C D, and dragging C to the end yields 3,2 with
        ' widths 90 and 80.
        Assert.Contains("AfficherColonnes=3,2", lignesIni)
        Assert.Contains("LargeurColonnes=90,80", lignesIni)
    End Sub

    <Fact>
    Public Sub Mise_en_page_gardee_par_OK_et_laissee_par_Annuler()
        Dim g = Comptes()
        Dim texte = Imprimer(
            Sub() g.imprimergrilleavecparametrage(ini, False, {"Titre"}),
            Sub(d)
                Dim dialogue = CType(d, Formparam)
                ' Each click opens the page setup dialog once, and the second and third steps
                ' answer the two dialogs.
                dialogue.Btmiseenpage.PerformClick()
                dialogue.Btmiseenpage.PerformClick()
                Valider(dialogue)
            End Sub,
            Sub(d)
                Dim edition = CType(d, Formparamedition)
                Assert.Contains("DejaVu Sans", edition.Cbpolice.Items.Cast(Of String))
                edition.LPPPortrait.Text = "2"
                edition.Margehaute.Text = "10"
                edition.Cbpolice.Text = "DejaVu Sans"
                edition.Taillecar.Text = "12"
                ' OK keeps 2 lines per portrait page, a top margin of 10, and the font DejaVu Sans
                ' at size 12.
                edition.BtOK.PerformClick()
            End Sub,
            Sub(d)
                Dim edition = CType(d, Formparamedition)
                ' The second opening shows the values that the first one kept.
                Assert.Equal("2", edition.LPPPortrait.Text)
                edition.LPPPaysage.Text = "9"
                ' Cancel drops the landscape value of 9, so the ini keeps 45.
                edition.Btannuler.PerformClick()
            End Sub,
            AddressOf Valider)
        ' Two rows per portrait page put rows 1 and 2 on page one and row 3 on page two, with the
        ' title and header repeated on each page.
        Dim pages = texte.Split(vbFormFeed)
        Assert.Equal({"Titre", "Code Nom Montant", "1 Alpha 10", "2 Beta 20", ""}, Lignes(pages(0)).Take(5))
        Assert.Equal({"Titre", "Code Nom Montant", "3 Gamma 30"}, Lignes(pages(1)).Take(3))
        Dim lignesIni = File.ReadAllLines(ini)
        Assert.Contains("lignesparpage=2", lignesIni)
        Assert.Contains("lignesparpagepaysage=45", lignesIni)
        Assert.Contains("margehaut=10", lignesIni)
        Assert.Contains("police=DejaVu Sans", lignesIni)
        Assert.Contains("taille=12", lignesIni)
    End Sub
End Class
