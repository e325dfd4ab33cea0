Imports System.Text.RegularExpressions

''' <summary>
''' What the tests share: a caller's form holding the grid, the answers given to the modal
''' dialogs from a timer, and the PDF that the CUPS PDF printer writes.
''' </summary>
Module Outils
    Public ReadOnly DossierPdf As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")

    ''' <summary>A form "FormTest" holding the grid "Grille", one column per header, one row per table.</summary>
    Public Function Grille(entetes() As String, ParamArray lignes()() As Object) As Global.Talrotro.Talrotro
        Dim forme As New Form With {.Name = "FormTest"}
        Dim g As New Global.Talrotro.Talrotro With {.Name = "Grille", .AllowUserToAddRows = False}
        forme.Controls.Add(g)
        For Each entete In entetes
            g.Columns.Add(entete, entete)
        Next
        For Each ligne In lignes
            g.Rows.Add(ligne)
        Next
        forme.Show()
        Return g
    End Function

    ''' <summary>
    ''' Runs appel while timers hand each modal dialog it shows, in order, to the next step; a step
    ''' that shows a dialog in turn waits in it, so the next step gets its own timer. A dialog left
    ''' over once the steps are spent, or whose step fails, is closed, and the test fails.
    ''' </summary>
    Public Sub Repondre(appel As Action, ParamArray etapes() As Action(Of Form))
        Dim ouvertes As New List(Of Form)
        Dim suivante = 0
        Dim echec As Exception = Nothing
        Dim minuteries As New List(Of Timer)
        Dim armer As Action = Nothing
        armer = Sub()
                    Dim minuterie As New Timer With {.Interval = 150}
                    minuteries.Add(minuterie)
                    AddHandler minuterie.Tick,
                        Sub()
                            Dim dialogue = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.Modal AndAlso Not ouvertes.Contains(f))
                            If dialogue Is Nothing Then Exit Sub
                            minuterie.Stop()
                            ouvertes.Add(dialogue)
                            ' Shown again later, the same form is a new dialog.
                            Dim fermee As FormClosedEventHandler = Nothing
                            fermee = Sub()
                                         ouvertes.Remove(dialogue)
                                         RemoveHandler dialogue.FormClosed, fermee
                                     End Sub
                            AddHandler dialogue.FormClosed, fermee
                            suivante += 1
                            armer()
                            Try
                                If suivante > etapes.Length Then dialogue.Close() Else etapes(suivante - 1)(dialogue)
                            Catch ex As Exception
                                echec = If(echec, ex)
                                dialogue.Close()
                            End Try
                        End Sub
                    minuterie.Start()
                End Sub
        armer()
        Try
            appel()
        Finally
            minuteries.ForEach(Sub(m) m.Dispose())
        End Try
        If echec IsNot Nothing Then Throw New Exception("Étape en échec", echec)
        Assert.Equal(etapes.Length, suivante)
    End Sub

    ''' <summary>Presses the dialog's OK button.</summary>
    Public Sub Valider(dialogue As Form)
        Dim bouton = If(TryCast(dialogue.AcceptButton, Button), dialogue.Controls.OfType(Of Button).First(Function(b) b.Text = "OK"))
        bouton.PerformClick()
    End Sub

    Public Sub Fermer(dialogue As Form)
        dialogue.Close()
    End Sub

    ''' <summary>Runs appel as Repondre does and returns the PDF it printed, as pdftotext -layout reads it.</summary>
    Public Function Imprimer(appel As Action, ParamArray etapes() As Action(Of Form)) As String
        Return Imprimer("-layout", appel, etapes)
    End Function

    Public Function Imprimer(options As String, appel As Action, ParamArray etapes() As Action(Of Form)) As String
        ' The printer names every job's file alike, so the new PDF is the one written since the call.
        Dim debut = DateTime.Now
        Repondre(appel, etapes)
        Dim limite = DateTime.Now.AddSeconds(60)
        Do
            Threading.Thread.Sleep(500)
            Dim nouveau = If(Directory.Exists(DossierPdf), Directory.GetFiles(DossierPdf, "*.pdf").FirstOrDefault(Function(f) File.GetLastWriteTime(f) > debut), Nothing)
            If nouveau IsNot Nothing Then
                Dim texte = Lancer("pdftotext", options & " """ & nouveau & """ -")
                If texte IsNot Nothing Then Return texte
            End If
        Loop While DateTime.Now < limite
        Throw New Exception("Aucun PDF dans " & DossierPdf)
    End Function

    Private Function Lancer(programme As String, arguments As String) As String
        Dim info As New ProcessStartInfo(programme, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p = Process.Start(info)
            Dim sortie = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return If(p.ExitCode = 0, sortie, Nothing)
        End Using
    End Function

    ''' <summary>The lines of pdftotext -layout, each run of blanks read as one, empty lines kept.</summary>
    Public Function Lignes(texte As String) As String()
        Return texte.Split(ChrW(10)).Select(Function(l) Regex.Replace(l, "\s+", " ").Trim()).ToArray()
    End Function

    ''' <summary>The pages of pdftotext -bbox: their size in points, their words with their left and right edges.</summary>
    Public Function Pages(bbox As String) As List(Of (Largeur As Double, Hauteur As Double, Mots As List(Of (Texte As String, Gauche As Double, Droite As Double))))
        Dim resultat As New List(Of (Largeur As Double, Hauteur As Double, Mots As List(Of (Texte As String, Gauche As Double, Droite As Double))))
        For Each page As Match In Regex.Matches(bbox, "<page width=""([\d.]+)"" height=""([\d.]+)"">(.*?)</page>", RegexOptions.Singleline)
            Dim mots = Regex.Matches(page.Groups(3).Value, "<word xMin=""([\d.]+)"" yMin=""[\d.]+"" xMax=""([\d.]+)"" yMax=""[\d.]+"">([^<]*)</word>").Cast(Of Match).
                Select(Function(m) (m.Groups(3).Value, Nombre(m.Groups(1).Value), Nombre(m.Groups(2).Value))).ToList()
            resultat.Add((Nombre(page.Groups(1).Value), Nombre(page.Groups(2).Value), mots))
        Next
        Return resultat
    End Function

    Private Function Nombre(texte As String) As Double
        Return Double.Parse(texte, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Draws the preview dialog's first page as it shows it, at full size, then closes the dialog.</summary>
    Public Function Photographier(dialogue As Form) As Byte()
        Dim apercu = CType(dialogue, PrintPreviewDialog).PrintPreviewControl
        apercu.Zoom = 1
        Using image As New Bitmap(apercu.Width, apercu.Height), flux As New MemoryStream()
            apercu.DrawToBitmap(image, New Rectangle(Point.Empty, apercu.Size))
            dialogue.Close()
            image.Save(flux, Imaging.ImageFormat.Bmp)
            Return flux.ToArray()
        End Using
    End Function
End Module
