Imports Talrotro.Talrotro

Public Class ImpressionTests
    <Fact>
    Public Sub Imprime_titres_entetes_et_lignes_coupees()
        Dim longue = New String("x"c, 150)
        Dim g = Grille({"Nom", "Code"}, {"Alpha", "1"}, {"Beta", "2"}, {longue, "3"})
        ' %page and %totalpages become 1 and 1; %datell, %datel and %date give the three date
        ' formats checked below, and the "|" between them stays as typed.
        Dim texte = Lignes(Imprimer(Sub() g.imprimergrille({"Liste %page / %totalpages", "%datell|%datel|%date"}), AddressOf Valider))
        Assert.Equal({"Liste 1 / 1", Format(Now, "dddd d MMMM yyyy") & "|" & Format(Now, "dd MMMM yyyy") & "|" & Format(Now, "dd/MM/yyyy"),
                      "Nom Code", "Alpha 1", "Beta 2"}, texte.Take(5))
        ' A cell is cut to its column's width and ends with "..".
        Assert.Matches("^x+\.\. ?3$", texte(5))
        Assert.True(texte(5).Length < longue.Length)
    End Sub

    <Fact>
    Public Sub Lignes_par_page_selon_l_orientation()
        Dim lignes = {({"1"}), ({"2"}), ({"3"}), ({"4"}), ({"5"})}
        ' With the title Nothing, 2 rows per portrait page and 3 per landscape page, the five rows
        ' fall on pages of 2, 2 and 1 words.
        Dim portrait = Pages(Imprimer("-bbox", Sub() Grille({"Code"}, lignes).imprimergrille(Nothing, 2, 3), AddressOf Valider))
        Assert.Equal({2, 2, 1}, portrait.Select(Function(p) p.Mots.Count))
        Assert.True(portrait(0).Largeur < portrait(0).Hauteur)

        ' forcerpaysage preselects landscape for one dialog, then lignesParPagepaysage applies.
        Dim g = Grille({"Code"}, lignes)
        g.forcerpaysage = True
        Dim paysage = Pages(Imprimer("-bbox", Sub() g.imprimergrille(Nothing, 2, 3), AddressOf Valider))
        ' In landscape the same five rows go 3 to the first page, then 2.
        Assert.Equal({3, 2}, paysage.Select(Function(p) p.Mots.Count))
        Assert.True(paysage(0).Largeur > paysage(0).Hauteur)
        Assert.False(g.forcerpaysage)
    End Sub

    <Fact>
    Public Sub Impression_selective_sans_ligne_vide()
        Dim g = Grille({"Code"}, {"1"}, {"2"}, {"3"}, {"4"})
        ' tabsel has one more entry than there are rows; True at 1 and 3 prints rows "2" and "4",
        ' with no blank line left for the skipped rows.
        Dim texte = Lignes(Imprimer(Sub() g.imprimergrille({"Choix"}, selection:=typeselectionexport.selectionsurtableau, tabsel:={False, True, False, True, False}), AddressOf Valider))
        Assert.Equal({"Choix", "Code", "2", "4", ""}, texte.Take(5))
    End Sub

    <Fact>
    Public Sub Bordereau_un_lot_par_page_avec_sous_total()
        Dim entetes = Enumerable.Range(0, 10).Select(Function(i) "C" & i).ToArray()
        ' Columns 7, 8 and 9 carry the amounts; rows a and b share "F/1", and row c has "G/2".
        Dim g = Grille(entetes, {"a", "F/1", "", "", "", "", "", 10.5, 2.5, 1.0}, {"b", "F/1", "", "", "", "", "", 20.0, 5.0, 2.0}, {"c", "G/2", "", "", "", "", "", 7.0, 1.0, 0.5})
        g.Width = 2000
        g.bordereauiris = True
        Dim pages = Imprimer(Sub() g.imprimergrille({"Bordereau"}, taille:=6), AddressOf Valider).Split(vbFormFeed)
        Dim lot = Function(n As Integer, nombre As Integer, f As Double, ra As Double, rc As Double) "Lot : " & n & " Nombre de factures : " & nombre &
            " Total facturation : " & Format(f, "####0.00") & " Total remboursement AMO: " & Format(ra, "####0.00") & " Total remboursement Comp: " & Format(rc, "####0.00")
        ' pdftotext ends each page with a form feed, so two pages split into three parts.
        Assert.Equal(3, pages.Length)
        ' Lot 1 sums rows a and b: 10.5 + 20.0 = 30.5, 2.5 + 5.0 = 7.5 and 1.0 + 2.0 = 3.0, over 2
        ' invoices.
        Assert.Contains(lot(1, 2, 30.5, 7.5, 3.0), Lignes(pages(0)))
        ' Row c, which belongs to another lot, starts a new page.
        Assert.DoesNotContain(Lignes(pages(0)), Function(l) l.StartsWith("c "))
        Assert.Contains(lot(2, 1, 7.0, 1.0, 0.5), Lignes(pages(1)))
        Assert.Contains(Lignes(pages(1)), Function(l) l.StartsWith("c G/2"))
    End Sub

    <Fact>
    Public Sub Apercu_montre_les_pages_et_leur_total()
        Dim g = Grille({"Code"}, {"1"}, {"2"}, {"3"})
        Dim paysage As New List(Of Boolean)
        ' Records the orientation of every page that the document draws.
        AddHandler g.PrintDocumenttalrotro.PrintPage, Sub(s, e) paysage.Add(e.PageSettings.Landscape)
        Dim apercu = Function(titre As String)
                         Dim image As Byte() = Nothing
                         ' Three rows at 2 per page make two pages; Photographier keeps the image
                         ' of the first page and closes the preview.
                         Repondre(Sub() g.apercugrille({titre}, 2, 3), Sub(d) image = Photographier(d))
                         Return image
                     End Function
        ' The first preview of a grid already knows its page count.
        Dim avecJetons = apercu("Page %page / %totalpages")
        Assert.Equal({False, False}, paysage)
        ' The image equals the one with the literal "Page 1 / 2" and differs from "Page 1 / ", so
        ' the token became 2.
        Assert.Equal(apercu("Page 1 / 2"), avecJetons)
        Assert.NotEqual(apercu("Page 1 / "), avecJetons)

        paysage.Clear()
        g.forcerpaysage = True
        apercu("Paysage")
        ' Three rows at 3 per landscape page give one page and one True.
        Assert.Equal({True}, paysage)
    End Sub
End Class
