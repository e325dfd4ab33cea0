Imports Talrotro.Talrotro

Public Class ExportTests
    ''' <summary>
    ''' Each call gets a fresh temp path, so tests never share an output file.
    ''' </summary>
    Private Function Fichier() As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
    End Function

    <Fact>
    Public Sub Exporte_toutes_les_lignes_avec_entete()
        Dim g = Grille({"Code", "Nom"}, {"1", "Alpha"}, {"2", Nothing}, {"3", "Gamma"})
        Dim sortie = Fichier()
        Assert.Equal(1, g.exportergrille(sortie, ";", True))
        ' The Nothing cell is written as an empty field, which gives "2;".
        Assert.Equal({"Code;Nom", "1;Alpha", "2;", "3;Gamma"}, File.ReadAllLines(sortie))
    End Sub

    <Fact>
    Public Sub Sans_entete_le_fichier_commence_par_la_premiere_ligne()
        Dim g = Grille({"Code", "Nom"}, {"1", "Alpha"}, {"2", "Beta"})
        Dim sortie = Fichier()
        ' With False no header line is written, and any string can serve as the separator.
        Assert.Equal(1, g.exportergrille(sortie, vbTab, False))
        Assert.Equal({"1" & vbTab & "Alpha", "2" & vbTab & "Beta"}, File.ReadAllLines(sortie))
    End Sub

    <Fact>
    Public Sub Selection_par_tableau_ou_par_case_OUI()
        Dim g = Grille({"Code", "Nom"}, {"1", "Alpha"}, {"2", "Beta"}, {"3", "Gamma"})
        Dim sortie = Fichier()
        ' Four entries for three rows; the True entries at 0 and 2 keep rows 1 and 3.
        Assert.Equal(1, g.exportergrille(sortie, ";", False, typeselectionexport.selectionsurtableau, {True, False, True, False}))
        Assert.Equal({"1;Alpha", "3;Gamma"}, File.ReadAllLines(sortie))

        Dim coche As New Global.Talrotro.Talrotro With {.AllowUserToAddRows = False}
        coche.Columns.Add(New DataGridViewCheckBoxColumn With {.HeaderText = "Choix", .TrueValue = "OUI", .FalseValue = "NON"})
        coche.Columns.Add("Nom", "Nom")
        coche.Rows.Add("NON", "Alpha") : coche.Rows.Add("OUI", "Beta") : coche.Rows.Add("OUI", "Gamma")
        ' Only rows whose first cell holds "OUI" are written, and the header line still comes
        ' first.
        Assert.Equal(1, coche.exportergrille(sortie, ";", True, typeselectionexport.selectionsurpremierecolonne))
        Assert.Equal({"Choix;Nom", "OUI;Beta", "OUI;Gamma"}, File.ReadAllLines(sortie))
    End Sub

    <Fact>
    Public Sub Codes_de_retour()
        Dim g = Grille({"Code"}, {"1"}, {"2"})
        Dim sortie = Fichier()
        ' tabsel holds RowCount + 1 entries; its check comes before the empty-grid one.
        Assert.Equal(-2, g.exportergrille(sortie, ";", True, typeselectionexport.selectionsurtableau))
        ' Two entries for two rows is one too few, so the call returns -2.
        Assert.Equal(-2, g.exportergrille(sortie, ";", True, typeselectionexport.selectionsurtableau, {True, True}))
        ' Even on an empty grid the short array gives -2, not 0.
        Assert.Equal(-2, Grille({"Code"}).exportergrille(sortie, ";", True, typeselectionexport.selectionsurtableau, {True, True}))
        Assert.Equal(0, Grille({"Code"}).exportergrille(sortie, ";", True))
        ' No cell in the first column reads "OUI" here, and the call returns -3.
        Assert.Equal(-3, g.exportergrille(sortie, ";", True, typeselectionexport.selectionsurpremierecolonne))
        Dim res = 0
        ' A path through a missing folder makes the export show a dialog, which Valider answers,
        ' and then return -1.
        Repondre(Sub() res = g.exportergrille(Path.Combine(sortie, "absent", "x.txt"), ";", True), AddressOf Valider)
        Assert.Equal(-1, res)
        ' Every call above failed, so none of them created the output file.
        Assert.False(File.Exists(sortie))
    End Sub
End Class
