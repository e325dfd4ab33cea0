''' <summary>
''' Keeps one shared set of report-layout settings (orientation, titles, column order and widths,
''' margins, lines per page, font, window positions) in the module-level parametat, plus ANSI
''' kernel32 profile-API declarations for reading and writing them. Paired arrays hold column order
''' and widths before and after an edit, with a flag marking an edit in progress.
''' checkvaliditecolonnes counts duplicate column indexes so callers can reject an invalid column
''' order.
''' </summary>
Module Parametrage
    Public Structure parametrageetat
        Dim pointini As String
        Dim sectionini As String
        Dim paysage As Boolean
        Dim titre() As String
        Dim tableaucolonnes() As Integer
        Dim largeurcolonnes() As Integer
        Dim tableaucolonnessupprimees() As Integer
        Dim margegauche As Integer, margedroite As Integer, margehaut As Integer, margebas As Integer
        Dim lignesparpage As Integer, lignesparpagepaysage As Integer
        Dim conserverparam As Boolean
        Dim positionformparam As position, positionformajoutcolonne As position
        Dim positionentete As position
        Dim modeapercu As Boolean
        Dim police As String, taille As Integer, tailleentete As Integer
    End Structure
    Public Structure position
        Dim top As Integer, left As Integer, height As Integer, width As Integer
    End Structure
    ''' <summary>
    ''' GetPrivateProfileInt returns nDefault when the key is absent; GetPrivateProfileString copies
    ''' into a caller-sized lpReturnedString buffer of nSize characters and returns the count
    ''' copied.
    ''' </summary>
    Public Declare Function GetPrivateProfileInt Lib "kernel32" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Public titreparam() As String
    Public dgvccparam As System.Windows.Forms.DataGridViewColumnCollection
    Public copycontparam As New Talrotro
    Public copyorigcontparam As Talrotro

    Public parametat As parametrageetat
    Public colonneencours As Integer
    Public ancientableau() As Integer
    Public nouveautableau() As Integer
    Public ancientableaulargeur() As Integer
    Public nouveautableaulargeur() As Integer
    Public enChangementDeColonne As Boolean = False

    ''' <summary>
    ''' Returns 0 only when neither array repeats a value; parametat.tableaucolonnes must be
    ''' allocated or UBound throws.
    ''' </summary>
    Public Function checkvaliditecolonnes(Optional tableauini() As Integer = Nothing) As Integer
        Dim i As Integer, j As Integer
        Dim resultat As Integer = 0
        For i = 0 To UBound(parametat.tableaucolonnes)
            For j = 0 To UBound(parametat.tableaucolonnes)
                If i <> j Then
                    ' Each matching pair is counted in both orders, so {1,2,1} yields 2 and a
                    ' value present three times yields 6.
                    If parametat.tableaucolonnes(j) = parametat.tableaucolonnes(i) Then
                        resultat = resultat + 1
                    End If
                End If
            Next
        Next
        ' The optional array is checked only against itself and its count is added; a value shared
        ' between the two arrays is not counted.
        If Not tableauini Is Nothing Then
            For i = 0 To UBound(tableauini)
                For j = 0 To UBound(tableauini)
                    If i <> j Then
                        If tableauini(j) = tableauini(i) Then
                            resultat = resultat + 1
                        End If
                    End If
                Next
            Next
        End If
        Return resultat
    End Function
End Module
