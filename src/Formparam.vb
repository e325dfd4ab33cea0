''' <summary>
''' Lets the user pick which columns of the grid copyorigcontparam are printed, in what order and at
''' what width, along with a title and orientation, and stores these choices in an INI file.
''' parametat.tableaucolonnes holds source column indices in print order, and
''' parametat.largeurcolonnes holds the matching widths by the same position. Load reads the window
''' geometry and builds Talrotroparam from those arrays. A right-click on a header deletes or
''' re-adds columns, and a header drag rebuilds the order in nouveautableau, which CellMouseUp
''' commits. OK copies the chosen columns into copycontparam, stores the title and orientation,
''' calls sauverparametres and closes.
''' </summary>
Public Class Formparam
    Private Sub BtOK_Click(sender As Object, e As EventArgs) Handles BtOK.Click
        Dim i, j As Integer
        ' Both rows and columns are cleared because cells can only be added once the new column
        ' set exists.
        copycontparam.Rows.Clear()
        copycontparam.Columns.Clear()
        ' Each entry picks a source column, so tableaucolonnes = {3,0} makes copy column 0 the
        ' source column 3 and copy column 1 the source column 0.
        For i = 0 To UBound(parametat.tableaucolonnes)
            copycontparam.Columns.Add(copyorigcontparam.Columns(parametat.tableaucolonnes(i)).Name, copyorigcontparam.Columns(parametat.tableaucolonnes(i)).HeaderText)
        Next
        For i = 0 To UBound(parametat.tableaucolonnes)
            ' Width and style are set by position, so largeurcolonnes(i) must describe the column
            ' chosen by tableaucolonnes(i).
            copycontparam.Columns(i).Width = parametat.largeurcolonnes(i)
            copycontparam.Columns(i).DefaultCellStyle = copyorigcontparam.Columns(parametat.tableaucolonnes(i)).DefaultCellStyle


        Next

        ' One row is added per source row, and cell (j,i) takes the value of source column
        ' tableaucolonnes(j) in that row.
        For i = 0 To copyorigcontparam.RowCount - 1
            copycontparam.Rows.Add()
            For j = 0 To UBound(parametat.tableaucolonnes)
                copycontparam(j, i).Value = copyorigcontparam(parametat.tableaucolonnes(j), i).Value
            Next
        Next
        ' Load makes the box multiline only when titreparam had two or more lines, so splitting on
        ' CrLf gives one title entry per line. A single-line box overwrites only titre(0), and a
        ' hidden box leaves titre unchanged.
        If TextBoxparam.Multiline Then
            parametat.titre = Split(TextBoxparam.Text, vbCrLf)
        Else
            If TextBoxparam.Visible Then
                parametat.titre(0) = TextBoxparam.Text
            Else
            End If

        End If
        parametat.paysage = Checkpaysage.Checked
        ' Settings are written before the form closes.
        Call sauverparametres()
        Me.Close()


    End Sub
    ''' <summary>
    ''' Writes each print setting as a key of section sectionini in the INI file pointini through
    ''' WritePrivateProfileString.
    ''' </summary>
    Public Sub sauverparametres()
        Dim i As Integer
        Dim sauvecolonnes As String = ""
        If checkvaliditecolonnes(Nothing) > 0 Then
            i = i

        End If
        ' Indices are joined with commas and no trailing comma, so {3,0,5} is saved as "3,0,5".
        For i = 0 To UBound(parametat.tableaucolonnes)
            sauvecolonnes = sauvecolonnes & parametat.tableaucolonnes(i) & IIf(i = UBound(parametat.tableaucolonnes), "", ",")
        Next
        i = WritePrivateProfileString(parametat.sectionini, "AfficherColonnes", sauvecolonnes, parametat.pointini)
        sauvecolonnes = ""
        ' Each width goes to its column's print position, its DisplayIndex.
        For i = 0 To UBound(parametat.largeurcolonnes)
            parametat.largeurcolonnes(Talrotroparam.Columns(i).DisplayIndex) = Talrotroparam.Columns(i).Width
        Next
        ' Widths are joined the same way, e.g. {80,120} gives "80,120". The last-comma test uses
        ' the bound of tableaucolonnes, which matches only while both arrays have the same length.
        For i = 0 To UBound(parametat.largeurcolonnes)
            sauvecolonnes = sauvecolonnes & parametat.largeurcolonnes(i) & IIf(i = UBound(parametat.tableaucolonnes), "", ",")
        Next
        i = WritePrivateProfileString(parametat.sectionini, "LargeurColonnes", sauvecolonnes, parametat.pointini)
        ' Geometry is saved only when the bottom and right edges fall inside the primary screen. A
        ' window dragged partly off-screen therefore keeps the previously stored position.
        If Me.Top + Me.Height < Screen.PrimaryScreen.Bounds.Height And Me.Left + Me.Width < Screen.PrimaryScreen.Bounds.Width Then
            i = WritePrivateProfileString(parametat.sectionini, "formparamtop", CStr(Me.Top), parametat.pointini)
            i = WritePrivateProfileString(parametat.sectionini, "formparamleft", CStr(Me.Left), parametat.pointini)
            i = WritePrivateProfileString(parametat.sectionini, "formparamwidth", CStr(Me.Width), parametat.pointini)
            i = WritePrivateProfileString(parametat.sectionini, "formparamheight", CStr(Me.Height), parametat.pointini)
        End If
        parametat.paysage = Checkpaysage.Checked
        ' Landscape is stored as "-1" or "0", the integer forms of True and False.
        i = WritePrivateProfileString(parametat.sectionini, "modepaysage", CStr(IIf(parametat.paysage, "-1", 0)), parametat.pointini)
        If Checkconserver.Checked Then
            i = WritePrivateProfileString(parametat.sectionini, "conserverparam", "-1", parametat.pointini)

        Else
            i = WritePrivateProfileString(parametat.sectionini, "conserverparam", "0", parametat.pointini)


        End If

        ' Margins, lines per page, font and size are not edited on this form. They are written
        ' back as parametat currently holds them.
        i = WritePrivateProfileString(parametat.sectionini, "margedroite", CStr(parametat.margedroite), parametat.pointini)
        i = WritePrivateProfileString(parametat.sectionini, "margegauche", CStr(parametat.margegauche), parametat.pointini)
        i = WritePrivateProfileString(parametat.sectionini, "margehaut", CStr(parametat.margehaut), parametat.pointini)
        i = WritePrivateProfileString(parametat.sectionini, "margebas", CStr(parametat.margebas), parametat.pointini)
        i = WritePrivateProfileString(parametat.sectionini, "lignesparpagepaysage", CStr(parametat.lignesparpagepaysage), parametat.pointini)
        i = WritePrivateProfileString(parametat.sectionini, "lignesparpage", CStr(parametat.lignesparpage), parametat.pointini)
        i = WritePrivateProfileString(parametat.sectionini, "police", parametat.police, parametat.pointini)
        i = WritePrivateProfileString(parametat.sectionini, "taille", CStr(parametat.taille), parametat.pointini)

    End Sub

    ''' <summary>
    ''' Builds Talrotroparam the same way OK builds copycontparam, so right after loading each
    ''' column's Index equals its print position. It then snapshots the order and widths as the
    ''' baseline for the next drag.
    ''' </summary>
    Public Sub chargergrilleparam()
        Talrotroparam.Rows.Clear()
        Talrotroparam.Columns.Clear()
        Dim i, j As Integer
        For i = 0 To UBound(parametat.tableaucolonnes)
            Talrotroparam.Columns.Add(copyorigcontparam.Columns(parametat.tableaucolonnes(i)).Name, copyorigcontparam.Columns(parametat.tableaucolonnes(i)).HeaderText)
        Next
        For i = 0 To UBound(parametat.tableaucolonnes)
            Talrotroparam.Columns(i).Width = parametat.largeurcolonnes(i)
            Talrotroparam.Columns(i).DefaultCellStyle = copyorigcontparam.Columns(parametat.tableaucolonnes(i)).DefaultCellStyle
        Next
        ' Allowing reordering is what raises ColumnDisplayIndexChanged when a header is dragged.
        Talrotroparam.AllowUserToResizeColumns = True
        Talrotroparam.AllowUserToOrderColumns = True
        For i = 0 To copyorigcontparam.RowCount - 1
            Talrotroparam.Rows.Add()
            For j = 0 To UBound(parametat.tableaucolonnes)
                Talrotroparam(j, i).Value = copyorigcontparam(parametat.tableaucolonnes(j), i).Value
            Next
        Next
        ' ColumnDisplayIndexChanged looks up a moved column's source through its Index, which
        ' stays as loaded. These copies keep that lookup valid while tableaucolonnes itself is
        ' being changed.
        ReDim ancientableau(UBound(parametat.tableaucolonnes))
        ReDim ancientableaulargeur(UBound(parametat.tableaucolonnes))
        For i = 0 To UBound(parametat.tableaucolonnes)
            ancientableau(i) = parametat.tableaucolonnes(i)
            ancientableaulargeur(i) = parametat.largeurcolonnes(i)
        Next
    End Sub

    Private Sub Formparam_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim toolTip1 As ToolTip

        ' When a key is missing, the position defaults to 0,0 and the size to 375 by 375.
        Me.Top = GetPrivateProfileInt(parametat.sectionini, "formparamtop", 0, parametat.pointini)
        Me.Left = GetPrivateProfileInt(parametat.sectionini, "formparamleft", 0, parametat.pointini)
        Me.Width = GetPrivateProfileInt(parametat.sectionini, "formparamwidth", 375, parametat.pointini)
        Me.Height = GetPrivateProfileInt(parametat.sectionini, "formparamheight", 375, parametat.pointini)
        ' The grid is built first because the title branch below sets its Top.
        Call chargergrilleparam()
        Checkpaysage.Checked = parametat.paysage
        Checkconserver.Checked = parametat.conserverparam
        TextBoxparam.Text = ""

        ' With no title lines the box is hidden and the grid moves to the top. One line gives a
        ' single-line box. Two or more give a multiline box 47 pixels high.
        If titreparam Is Nothing Then
            Talrotroparam.Top = 0
            TextBoxparam.Visible = False
        Else
            If UBound(titreparam) = -1 Then
                Talrotroparam.Top = 0
                TextBoxparam.Visible = False
            ElseIf UBound(titreparam) = 0 Then
                TextBoxparam.Visible = True
                TextBoxparam.Multiline = False
                TextBoxparam.Text = titreparam(0)
                Talrotroparam.Top = TextBoxparam.Height
            Else
                TextBoxparam.Visible = True
                TextBoxparam.Multiline = True
                For i = 0 To UBound(titreparam)
                    ' Lines are joined with CrLf between them, so {"A","B"} becomes "A", CrLf,
                    ' "B", which OK later splits back.
                    TextBoxparam.Text = TextBoxparam.Text & titreparam(i) & IIf(i = UBound(titreparam), "", vbCrLf)
                Next
                TextBoxparam.Height = 47
                Talrotroparam.Top = TextBoxparam.Height
            End If
        End If


        ' The tooltips only describe the two buttons and change no settings.
        toolTip1 = New ToolTip()
        toolTip1.AutoPopDelay = 5000
        toolTip1.InitialDelay = 800
        toolTip1.ReshowDelay = 500
        ' Force the ToolTip text to be displayed whether or not the form is active.
        toolTip1.ShowAlways = True

        toolTip1.SetToolTip(Btmiseenpage, "Mise en page de l'impression")
        toolTip1.SetToolTip(BtOK, "Enregistrer les paramètres et imprimer")

        Refresh()
    End Sub
    Public Sub Talrotroparam_SupprimerColonne(sender As Object, e As EventArgs)
        Dim i As Integer
        ' colonneencours is the Index of the right-clicked header, set in ColumnHeaderMouseClick.
        Dim resultat As MsgBoxResult = MsgBox("Voulez-vous supprimer la colonne " & Talrotroparam.Columns(colonneencours).HeaderText & " ?", MsgBoxStyle.OkCancel)
        If resultat = MsgBoxResult.Ok Then
            ' The print position is the column's DisplayIndex, which a reorder moves away from
            ' Column.Index, and its entry holds the source column that the removed list keeps.
            Dim position As Integer = Talrotroparam.Columns(colonneencours).DisplayIndex
            ' The source index is kept so that the add-column path can offer it again.
            Dim supprimee As Integer = parametat.tableaucolonnes(position)
            Talrotroparam.Columns.RemoveAt(colonneencours)
            ' Later entries shift left and the duplicated last slot is trimmed: deleting position
            ' 1 from {3,0,5} gives {3,5,5}, then {3,5}.
            For i = position To UBound(parametat.tableaucolonnes) - 1
                parametat.tableaucolonnes(i) = parametat.tableaucolonnes(i + 1)
                parametat.largeurcolonnes(i) = parametat.largeurcolonnes(i + 1)
            Next
            ' The delete item is only offered when more than one entry exists, so this branch
            ' normally runs. The else branch empties both arrays.
            If UBound(parametat.tableaucolonnes) > 0 Then
                ReDim Preserve parametat.tableaucolonnes(UBound(parametat.tableaucolonnes) - 1)
                ReDim Preserve parametat.largeurcolonnes(UBound(parametat.largeurcolonnes) - 1)
                ' Reloading puts Column.Index back in print order and retakes the baseline snapshot.
                Call chargergrilleparam()
            Else
                MsgBox("Dernière colonne ??")
                parametat.tableaucolonnes = Nothing
                parametat.largeurcolonnes = Nothing
            End If
            ' The removed list starts as Nothing and grows by one entry per deletion.
            If parametat.tableaucolonnessupprimees Is Nothing Then
                ReDim parametat.tableaucolonnessupprimees(0)
                parametat.tableaucolonnessupprimees(0) = supprimee
            Else
                ReDim Preserve parametat.tableaucolonnessupprimees(UBound(parametat.tableaucolonnessupprimees) + 1)
                parametat.tableaucolonnessupprimees(UBound(parametat.tableaucolonnessupprimees)) = supprimee
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does nothing unless the removed list exists and is non-empty. After Formajoutcolonne closes,
    ''' the grid is rebuilt from whatever parametat then holds.
    ''' </summary>
    Public Sub Talrotroparam_AjouterColonne(sender As Object, e As EventArgs)
        If parametat.tableaucolonnessupprimees Is Nothing Then
            MsgBox("Aucune colonne à ajouter ???")
            Exit Sub
        End If
        If UBound(parametat.tableaucolonnessupprimees) < 0 Then
            Exit Sub
        End If
        Formajoutcolonne.ShowDialog()

        Talrotroparam.Rows.Clear()
        Talrotroparam.Columns.Clear()
        Call chargergrilleparam()

    End Sub

    Private Sub Talrotroparam_Columnremoved(sender As Object, e As DataGridViewColumnEventArgs) Handles Talrotroparam.ColumnRemoved
        Dim i As Integer = 0
    End Sub

    Private Sub Talrotroparam_ColumnHeaderCellChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles Talrotroparam.ColumnHeaderCellChanged
        Dim i As Integer = 0
    End Sub

    Private Sub Talrotroparam_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Talrotroparam.ColumnHeaderMouseClick
        Dim j As Integer = 0
        j = e.RowIndex
        ' pos sums the widths of columns 0 through the clicked one by Index. With widths 80 and
        ' 120, clicking column 1 gives 200, the right edge of that header.
        colonneencours = e.ColumnIndex
        Dim pos As Integer
        For j = 0 To colonneencours
            pos = pos + Talrotroparam.Columns(j).Width
        Next
        If e.Button = MouseButtons.Right Then
            CmParam.Items.Clear()
            ' Delete is offered only when at least two columns remain, and Add only when some
            ' column has been removed.
            If UBound(parametat.tableaucolonnes) > 0 Then
                Dim itemMenu As New ToolStripMenuItem("Supprimer la colonne")
                AddHandler itemMenu.Click, AddressOf Talrotroparam_SupprimerColonne
                CmParam.Items.Add(itemMenu)
            End If
            If parametat.tableaucolonnessupprimees Is Nothing Then
            Else
                Dim itemMenu As New ToolStripMenuItem("Ajouter une colonne")
                AddHandler itemMenu.Click, AddressOf Talrotroparam_AjouterColonne

                CmParam.Items.Add(itemMenu)
            End If
            CmParam.Visible = True
            ' The menu is placed at the clicked header's right edge, measured from the form's
            ' left.
            CmParam.Left = Me.Left + Talrotroparam.Left + pos
            CmParam.Top = Me.Top + Talrotroparam.Top + SystemInformation.CaptionHeight
        End If

    End Sub

    Private Sub Talrotroparam_ColumnDisplayIndexChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles Talrotroparam.ColumnDisplayIndexChanged
        Dim i As Integer = 0
        Dim ot As Integer = 999
        Dim nt As Integer = 999
        ' The first event of a drag copies the current arrays into nouveautableau, and later
        ' events of the same drag reuse that copy until CellMouseDown clears the flag.
        If enChangementDeColonne = True Then
        Else
            enChangementDeColonne = True

            ReDim nouveautableau(UBound(parametat.tableaucolonnes))
            ReDim nouveautableaulargeur(UBound(parametat.tableaucolonnes))
            For i = 0 To UBound(parametat.tableaucolonnes)
                nouveautableau(i) = parametat.tableaucolonnes(i)
                nouveautableaulargeur(i) = parametat.largeurcolonnes(i)
            Next
        End If
        ' Each column whose DisplayIndex changed writes its baseline source into its new slot.
        ' With {3,0,5}, dragging Index 2 to the front gives slot 0 = 5, slot 1 = 3 and slot 2 = 0,
        ' i.e. {5,3,0}.
        nt = e.Column.DisplayIndex
        ot = e.Column.Index
        nouveautableau(nt) = ancientableau(ot)
        nouveautableaulargeur(nt) = ancientableaulargeur(ot)

        i = i

    End Sub

    Private Sub Talrotroparam_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Talrotroparam.CellMouseUp
        Dim i As Integer
        ' A pending reorder is committed only when checkvaliditecolonnes returns zero or less for
        ' it. Otherwise the flag stays set and tableaucolonnes is unchanged.
        If enChangementDeColonne Then
            If checkvaliditecolonnes(nouveautableau) > 0 Then
                i = i
            Else
                i = 0
                For i = 0 To UBound(parametat.tableaucolonnes)
                    parametat.tableaucolonnes(i) = nouveautableau(i)
                    parametat.largeurcolonnes(i) = nouveautableaulargeur(i)
                Next
                enChangementDeColonne = False
            End If

        End If
    End Sub



    Private Sub Talrotroparam_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Talrotroparam.CellMouseDown
        ' Clearing the flag makes the next drag start from a fresh copy of the committed order.
        enChangementDeColonne = False
    End Sub

    Sub resizegrille()
        ' The grid is inset 10 pixels on the left and leaves 50 pixels below it for the OK button
        ' and the two checkboxes.
        Talrotroparam.Left = 10
        Talrotroparam.Width = Me.Width - 35
        Talrotroparam.Height = Me.ClientRectangle.Height - Talrotroparam.Top - 50
        BtOK.Left = Talrotroparam.Left + Talrotroparam.Width - BtOK.Width
        BtOK.Top = Talrotroparam.Top + Talrotroparam.Height + 10
        Checkpaysage.Top = BtOK.Top - 5
        Checkpaysage.Left = Talrotroparam.Left
        Checkconserver.Top = Checkpaysage.Top + Checkpaysage.Height
        Checkconserver.Left = Checkpaysage.Left
        ' The title box and the page-setup button share the strip above the grid, together as wide
        ' as the grid.
        TextBoxparam.Width = Talrotroparam.Width - Btmiseenpage.Width
        Btmiseenpage.Left = TextBoxparam.Left + TextBoxparam.Width


    End Sub
    Private Sub Formparam_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        Call resizegrille()

    End Sub

    Private Sub Formparam_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Layout also runs on Shown because Load sets the grid's Top and the form size before the
        ' controls are placed.
        Call resizegrille()
    End Sub

    Private Sub Btmiseenpage_Click(sender As Object, e As EventArgs) Handles Btmiseenpage.Click
        ' Page setup opens as a modal dialog, so this form waits until it closes.
        Formparamedition.ShowDialog()
    End Sub
End Class
