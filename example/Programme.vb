''' <summary>
''' A caller of the grid: Exemple.exe donnees.txt shows the form "Exemple" holding the grid
''' "Grille", filled from the data file (fields separated by ";", the first line the headers),
''' with a button for each of the grid's calls.
''' </summary>
Module Programme
    ''' <summary>
    ''' Reads every line of the data file named by the first argument before any window opens; a
    ''' missing argument, an unreadable file or an empty file ends with a message box and no form.
    ''' </summary>
    Sub Main(arguments() As String)
        Dim lignes() As String
        Try
            lignes = File.ReadAllLines(arguments(0))
            ' An empty file is rejected here so that the constructor can take lignes(0) as the
            ' header line.
            If lignes.Length = 0 Then Throw New IOException("fichier vide")
        Catch ex As Exception
            ' With no argument, arguments(0) throws before any read, so the message names the
            ' missing file instead of the exception text.
            MsgBox("Fichier de données illisible : " & If(arguments.Length = 0, "aucun fichier indiqué", ex.Message))
            Exit Sub
        End Try
        Application.Run(New Exemple(arguments(0), lignes))
    End Sub
End Module

Public Class Exemple
    Inherits Form

    Private ReadOnly Grille As New Global.Talrotro.Talrotro With {.Name = "Grille", .AllowUserToAddRows = False, .Dock = DockStyle.Fill}
    Private ReadOnly donnees As String
    Private ReadOnly titre() As String

    Public Sub New(fichier As String, lignes() As String)
        Name = "Exemple"
        Text = "Exemple - " & Path.GetFileName(fichier)
        ' The full path is the base from which ChangeExtension derives the .ini of the parameter
        ' prints and the default .csv of the export.
        donnees = Path.GetFullPath(fichier)
        titre = {Path.GetFileName(fichier), "Page %page / %totalpages - %date"}
        For Each entete In lignes(0).Split(";"c)
            Grille.Columns.Add(entete, entete)
        Next
        For Each ligne In lignes.Skip(1)
            Grille.Rows.Add(ligne.Split(";"c))
        Next
        Dim boutons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        ' The CType on the first item types the array as (String, Action) tuples, so the lambdas
        ' after it convert to Action; the last two share one .ini and pass False to print or True
        ' to preview.
        For Each bouton In {("Exporter", CType(AddressOf Exporter, Action)),
                            ("Imprimer", Sub() Grille.imprimergrille(titre)),
                            ("Aperçu", Sub() Grille.apercugrille(titre)),
                            ("Imprimer avec paramètres", Sub() Grille.imprimergrilleavecparametrage(Path.ChangeExtension(donnees, ".ini"), False, titre)),
                            ("Aperçu avec paramètres", Sub() Grille.imprimergrilleavecparametrage(Path.ChangeExtension(donnees, ".ini"), True, titre))}
            Dim b As New Button With {.Text = bouton.Item1, .AutoSize = True}
            AddHandler b.Click, Sub() bouton.Item2()
            boutons.Controls.Add(b)
        Next
        ' Because it is added before the bottom panel, the filled grid docks last and takes only
        ' the space that the panel leaves.
        Controls.Add(Grille)
        Controls.Add(boutons)
        Size = New Drawing.Size(700, 400)
    End Sub

    Private Sub Exporter()
        Using choix As New SaveFileDialog With {.FileName = Path.ChangeExtension(donnees, ".csv")}
            If choix.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim resultat = Grille.exportergrille(choix.FileName, ";", True)
            ' Any code other than 1, the success value, is shown as it is.
            If resultat <> 1 Then MsgBox("exportergrille a rendu " & resultat)
        End Using
    End Sub
End Class
