''' <summary>
''' Checks the column width and alignment setters through the word positions of the printed PDF, and
''' checks apresslash on strings with and without slashes.
''' </summary>
Public Class AidesTests
    <Fact>
    Public Sub Largeur_et_alignement_des_colonnes()
        Dim g = Grille({"Code", "Montant", "Fin"}, {"A", "5", ""}, {"BB", "1234", ""})
        g.Set_Colwidth(2, 300)
        g.Width = 1000
        g.Set_Colwidth(1, 150)
        Assert.Equal(150, g.Get_Colwidth(1))
        ' 1 aligns right, 0 left, any other value leaves the alignment.
        g.Set_Colalignment(1, 1)
        g.Set_Colalignment(1, 7)
        g.Set_Colalignment(0, 1)
        g.Set_Colalignment(0, 0)
        ' The words of the first page, printed after OK in the print dialog, give each text's left
        ' and right edge in points.
        Dim mots = Pages(Imprimer("-bbox", Sub() g.imprimergrille({"T"}), AddressOf Valider))(0).Mots
        Dim mot = Function(texte As String) mots.First(Function(m) m.Texte = texte)
        Assert.Equal(mot("A").Gauche, mot("BB").Gauche, 1)
        Assert.Equal(mot("5").Droite, mot("1234").Droite, 1)
        Assert.True(mot("5").Gauche > mot("Montant").Droite)
    End Sub

    <Fact>
    Public Sub Texte_apres_le_dernier_slash()
        Dim g As New Global.Talrotro.Talrotro()
        Assert.Equal("c", g.apresslash("a/b/c"))
        ' A trailing slash leaves nothing after it, and a string with no slash comes back whole.
        Assert.Equal("", g.apresslash("abc/"))
        Assert.Equal("abc", g.apresslash("abc"))
        Assert.Equal("", g.apresslash(""))
    End Sub
End Class
