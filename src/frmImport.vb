' Runs a one-time import for the current agent. When the form loads it starts a timer; the first
' tick moves agent-suffixed configuration, layout, image and library files out of gImportPath,
' then Elabora rebuilds the device database from fixed-width text files named by a prefix plus "."
' plus gCodAgente. Elabora works on a copy of gDatabaseFile kept in a temp folder. Most sections
' parse their file into a schema-only table in lDs and hand each row to PopolaTabella, some insert
' straight through SQL, and four are driven by TabelleDB.xml through ImportaTabella. The agent
' section also decides which document types are enabled and fills Numeratori through
' TipiDocumento_e_Numeratori, and after the copy is swapped in, Ripristina_Numeratori reapplies
' the saved document numbers. The section order matters, because campaign rows look up campaign
' heads that an earlier section must already have handed on.
Imports DNWA.BHT700CL
Imports System
Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Xml.Linq

Public Class frmImport

    ''' <summary>
    ''' Window handle taken in the constructor and passed to FullScreen.InitializeFullScreen;
    ''' nothing else in this class reads it.
    ''' </summary>
    Private hWndImport As IntPtr

#Region " Dichiarazioni "

    ''' <summary>
    ''' Import file names, set at the start of Elabora as a fixed prefix plus "." plus gCodAgente
    ''' and indexed by idxFI. The upper bound 26 gives 27 slots. Indices 0 to 25 are filled and are
    ''' deleted again at the end of the import.
    ''' </summary>
    Private FileImport(26) As String
    ''' <summary>
    ''' Sigla letters of all fourteen gTipoDocumento entries, concatenated in index order when
    ''' Elabora starts; an agent record whose document field is "*" copies it into DocAbilitati.
    ''' </summary>
    Private DocTutti As String
    ''' <summary>
    ''' Sigla letters of the document types to enable. It starts with the types already enabled,
    ''' each agent record can replace it, and TipiDocumento_e_Numeratori reads it one letter at a
    ''' time.
    ''' </summary>
    Private DocAbilitati As String

    ''' <summary>
    ''' Holds one schema-only table per section while that section is parsed. Each section removes
    ''' its table after handing the rows on. The Agenti section keeps both Agenti and Numeratori
    ''' here at the same time, because TipiDocumento_e_Numeratori adds Numeratori rows while agent
    ''' lines are still being read.
    ''' </summary>
    Private lDs As New DataSet

#End Region

    Public Sub New()
        MyBase.New()

        '
        ' Required by the Windows Form Designer
        '
        InitializeComponent()
        ' Mouse capture is switched on only around the FullScreen.GetCapture call, whose result
        ' becomes the handle passed to InitializeFullScreen, and is then switched off again.
        Me.Capture = True
        hWndImport = FullScreen.GetCapture
        Me.Capture = False
        FullScreen.InitializeFullScreen(hWndImport)
    End Sub

    ''' <summary>
    ''' Slot of each import file in FileImport. CampagneScontiTeste and CampagneOmaggiTeste get the
    ''' same file name in Elabora: one head file holds both kinds of campaign, told apart by the
    ''' character at position 2 of each line. MAX_INDEX equals the array's upper bound and has no
    ''' file of its own.
    ''' </summary>
    Private Enum idxFI
        Agenti = 0
        Articoli = 1
        Barcodes = 2
        Clienti = 3
        ClientiAltro = 4
        CategorieArticolo1 = 5
        CategorieArticolo2 = 6
        ScontiCliArt = 7
        CampagneScontiTeste = 8
        CampagneScontiRighe = 9
        CampagneOmaggiTeste = 10
        CampagneOmaggiRighe = 11
        Vendibilita = 12
        Listini = 13
        Assortimenti = 14
        Frequenti = 15
        Sospesi = 16
        CausaliMV = 17
        Pagamenti = 18
        ConsegnaCT = 19
        Giri = 20
        CausaliMM = 21
        Sconti = 22
        DettaglioFrequenti = 23
        CodiciIva = 24
        Consegnatari = 25                                                'aggiunto il 02/01/06
        MAX_INDEX = 26
    End Enum

#Region " Form "

    Private Sub frmImport_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' Repaints the form on activation, so the labels and the progress bar show current values
        ' while the import runs on the UI thread.
        Me.Refresh()

        Main.cApp.InfoTastiera(LantaviaTitolo1)

    End Sub

    Private Sub frmImport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Main.cApp.InfoTastiera(LantaviaTitolo1)

    End Sub

    Private Sub frmImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Lets pending messages, including the first paint of the form, be handled before the
        ' timer that starts the import is armed.
        Application.DoEvents()

        ' The import is started by the timer rather than directly in Load, so the form is already
        ' visible when the long work begins; TI1_Tick switches the timer off before doing anything
        ' else.
        TI1.Enabled = True
        Me.Enabled = True

    End Sub

#End Region

#Region " Timer "

    Private Sub TI1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TI1.Tick

        ' Everything that follows runs on the UI thread; the DoEvents calls spread through the
        ' import are what keep the labels and the progress bar repainting.
        Application.DoEvents()
        ' Switched off before the long work, because DoEvents can deliver another Tick, and a
        ' second tick would start a second import on top of this one.
        TI1.Enabled = False

        ' The file moves come first, so that Elabora and ImportaTabella already see the new
        ' configuration: ImportaTabella reads TabelleDB.xml from gPath, which CaricaConfigurazione
        ' may just have replaced with an agent-suffixed copy.
        CaricaConfigurazione()      'carica la configurazione
        CaricaLayout()              'carica il nuovo layout

        CaricaImmagini()            'carica le immagini 09/01/2004
        CaricaEseguibili()          'carica gli eseguibili 09/01/04

        ' Elabora runs the whole database import, the database swap and any closing dialogs before
        ' it returns here.
        Elabora()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Installs agent-specific program files. An .EXE and any .dll whose name ends in "." plus
    ''' gCodAgente are copied into gROMPath without that suffix, overwriting what is there, and then
    ''' deleted from gImportPath, so the same files are not installed again on the next import.
    ''' </summary>
    Private Sub CaricaEseguibili()
        Dim fnImp As String
        Dim fnCnf As String
        Dim pfImp As String
        Dim pfCnf As String

        Dim EstImp As String
        Dim EstCnf As String

        Dim fImp As String
        Dim fCnf As String

        'carica prima l'DorvaLin.EXE.###
        fnImp = "DorvaLin.EXE." + gCodAgente
        ' The target name is the suffixed name without its suffix; with agent code 001, the source
        ' is the .EXE name followed by ".001".
        fnCnf = "DorvaLin.EXE"

        pfImp = Path.Combine(gImportPath, fnImp)
        pfCnf = Path.Combine(gROMPath, fnCnf)

        ' An agent-specific DorvaLin.EXE overwrites the one in gROMPath.
        If File.Exists(pfImp) = True Then
            ' Copying with overwrite and then deleting works as a move that also replaces an
            ' existing target; the source is deleted only after the copy has returned.
            File.Copy(pfImp, pfCnf, True)
            File.Delete(pfImp)
        End If

        EstImp = "." + gCodAgente
        EstCnf = ""

        pfImp = ""
        pfCnf = ""

        Dim f As String
        ' The pattern ends with "." plus the agent code, so it picks up only files meant for this
        ' agent; suffixed files for other codes stay in gImportPath.
        For Each f In Directory.GetFiles(gImportPath, "*.dll" + EstImp)

            pfImp = f
            fImp = Path.GetFileName(pfImp)
            ' Replace removes every occurrence of "." plus the code in the name, not only the
            ' trailing one. For code 001, "x.dll.001" becomes "x.dll". GetFileName leaves a bare
            ' name unchanged.
            fCnf = Path.GetFileName(fImp.Replace(EstImp, EstCnf))
            pfCnf = Path.Combine(gROMPath, fCnf)
            File.Copy(pfImp, pfCnf, True)
            File.Delete(pfImp)

        Next f

    End Sub

    ''' <summary>
    ''' Installs agent-specific configuration. The suffixed INI replaces the file at gFileIni, and
    ''' every file matching "*.xml." plus the agent code is moved into gPath under its plain name.
    ''' gPath is where ImportaTabella later reads TabelleDB.xml, so a new table layout sent this way
    ''' takes effect in the same import.
    ''' </summary>
    Private Sub CaricaConfigurazione()
        Dim fnImp As String
        Dim fnCnf As String
        Dim pfImp As String
        Dim pfCnf As String

        Dim EstImp As String
        Dim EstCnf As String

        Dim fImp As String
        Dim fCnf As String

        'carica prima l dorvalin.ini.###
        fnImp = "DorvaLin.INI." + gCodAgente
        fnCnf = "DorvaLin.INI"

        pfImp = Path.Combine(gImportPath, fnImp)
        pfCnf = gFileIni

        ' An agent-specific DorvaLin.INI overwrites the INI the program reads.
        If File.Exists(pfImp) = True Then
            File.Copy(pfImp, pfCnf, True)
            File.Delete(pfImp)
        End If

        'poi carica quelli con i nomi delle tabelle
        'es. welcome.xml.### (welcome.xml)
        EstImp = "." + gCodAgente
        EstCnf = ""

        pfImp = ""
        pfCnf = ""

        Dim f As String
        ' The files are handled in the order Directory.GetFiles returns them; each one has its own
        ' target name, so the order does not change the result.
        For Each f In Directory.GetFiles(gImportPath, "*.xml" + EstImp)

            pfImp = f
            fImp = Path.GetFileName(pfImp)
            fCnf = Path.GetFileName(fImp.Replace(EstImp, EstCnf))
            pfCnf = Path.Combine(gPath, fCnf)
            File.Copy(pfImp, pfCnf, True)
            File.Delete(pfImp)

        Next f

    End Sub

    ''' <summary>
    ''' Moves suffixed layout text files into gPathLayout under their plain names, overwriting any
    ''' layout already there, and deletes each source right after its copy.
    ''' </summary>
    Private Sub CaricaLayout()
        Dim EstImp As String
        Dim EstCnf As String

        Dim fImp As String
        Dim fCnf As String

        'carica  i layout es. logon2.txt.### logon2.txt
        EstImp = "." + gCodAgente
        EstCnf = ""

        Dim pfImp As String = ""
        Dim pfCnf As String = ""

        Dim f As String
        ' With agent code 001, logon2.txt.001 matches the pattern and becomes logon2.txt, while
        ' logon2.txt.002 stays in gImportPath for another agent.
        For Each f In Directory.GetFiles(gImportPath, "*.txt" + EstImp)

            pfImp = f
            fImp = Path.GetFileName(pfImp)
            fCnf = Path.GetFileName(fImp.Replace(EstImp, EstCnf))
            pfCnf = Path.Combine(gPathLayout, fCnf)
            File.Copy(pfImp, pfCnf, True)
            File.Delete(pfImp)

        Next f

    End Sub

    ''' <summary>
    ''' Moves suffixed PNG images into the Immagini folder under gAppPath, using the same
    ''' copy-then-delete step as the other loaders, so a stale image of the same name is replaced.
    ''' </summary>
    Private Sub CaricaImmagini()

        Dim EstImp As String
        Dim EstCnf As String

        Dim fImp As String
        Dim fCnf As String

        'carica le immagini es. nome.png.### nome.png
        EstImp = "." + gCodAgente
        EstCnf = ""

        Dim pfImp As String = ""
        Dim pfCnf As String = ""

        Dim f As String
        ' Only PNG files are matched; images in other formats carrying the agent suffix are left
        ' where they are.
        For Each f In Directory.GetFiles(gImportPath, "*.png" + EstImp)

            pfImp = f
            fImp = Path.GetFileName(pfImp)
            fCnf = Path.GetFileName(fImp.Replace(EstImp, EstCnf))
            ' The Immagini folder under gAppPath must already exist, because File.Copy does not
            ' create it.
            pfCnf = Path.Combine(gAppPath, "Immagini\" + fCnf)
            File.Copy(pfImp, pfCnf, True)
            File.Delete(pfImp)

        Next f

    End Sub

#End Region

    ''' <summary>
    ''' Sends one synthetic key event with code &amp;H32 through RegisterHKeys.keybd_event. Elabora
    ''' calls this at the start of every section except Clienti, so one event goes out per section
    ''' reached.
    ''' </summary>
    Private Sub PremiTasto()

        '50 per A e 51 per B (codici a fini statistici)
        Dim KeyEventA As Byte = &H32
        RegisterHKeys.keybd_event(KeyEventA, 0, 0, 0)

    End Sub

    ''' <summary>
    ''' Called for every non-empty agent line. When the line's agent field equals gCodAgente, it
    ''' first clears Abilitato and DocumentoDiDefault on all fourteen document types. Lines of any
    ''' agent then enable each type whose Sigla matches a letter of DocAbilitati, ignoring case.
    ''' Next it reads nine numbering groups from the line: each group that names at least one known
    ''' type adds a Numeratori row to lDs, and every matched type gets that group's sequence number
    ''' as TipoNumerazione.
    ''' </summary>
    Private Sub TipiDocumento_e_Numeratori(ByVal TipoRecord As String, _
                                                    ByVal lRiga As String)
        'FUNZIONE CHE ABILITA I TIPI DEI DOCUMENTI All'AGENTE INTERNO PRECEDENTEMENTE DEFINITI.
        'VIENE ASSEGNATO ALL'AGENTE INTERNO LA TIPOLOGIA DI "NUMERATORE" DEL DOCUMENTO
        'e laggiunge alla tabella numeratori. MODIFICATA IL 27/06/03

        Dim I, K As Integer
        Dim R As DataRow
        ' True while a default type is still to be chosen. It is switched on only for lines of
        ' gCodAgente, so lines of other agents can enable types but never choose a default.
        Dim TrovatoDocPer As Boolean
        Dim Df As Integer
        Dim cTD As Char

        ' Nine groups of document letters taken from the line, one per numbering slot; each group
        ' shares its 18-character block with a numerator and a number.
        Dim DocAuto(8) As String            'modificato il 04/03/2006
        Dim P, PPos As Integer

        'Abilitazione dei tipi documento dell'agente interno
        If DocAbilitati.Length > 0 Then

            'TRUE: flag che serve per settare il primo documento abilitato default 
            TrovatoDocPer = False

            'resetta gli attributi dei tipi documento
            If lRiga.Substring(1, 3).Trim = gCodAgente Then
                ' Clears all fourteen types, so after this line the enabled types are exactly
                ' those whose letters appear in DocAbilitati.
                For I = 0 To 13
                    gTipoDocumento(I).Abilitato = False
                    gTipoDocumento(I).DocumentoDiDefault = False
                    TrovatoDocPer = True
                Next I
            End If

            ' Letters are tried in the order they appear in DocAbilitati, so that order, not the
            ' index order of gTipoDocumento, decides the default. With letters "XY", where X is
            ' type 11 and Y is type 3, X is enabled without becoming the default and Y becomes the
            ' default.
            For K = 0 To DocAbilitati.Length - 1
                cTD = Convert.ToChar(DocAbilitati.Substring(K, 1))

                For I = 0 To 13
                    If cTD.ToString.ToUpper = gTipoDocumento(I).Sigla.ToString.ToUpper Then  'cerca la sigla del documento
                        gTipoDocumento(I).Abilitato = True
                        'abilita il documento di default
                        If TrovatoDocPer And (I < 10 Or I > 13) Then
                            TrovatoDocPer = False
                            gTipoDocumento(I).DocumentoDiDefault = True
                        End If
                        ' Stops at the first type matching this letter; a letter that matches no
                        ' Sigla is ignored without a message.
                        Exit For
                    End If
                Next
            Next

        End If    'end if abilitazione dei tipi documento dell'agente interno

        Array.Clear(DocAuto, 0, 9)
        ' The blocks are 18 characters wide and start at 144: a 2-character numerator, a
        ' 7-character number, then these 9 letters. Block n therefore holds its letters at 153 +
        ' 18n, giving 153, 171, and so on up to 297.
        DocAuto(0) = lRiga.Substring(153, 9).Trim()
        DocAuto(1) = lRiga.Substring(171, 9).Trim()
        DocAuto(2) = lRiga.Substring(189, 9).Trim()
        DocAuto(3) = lRiga.Substring(207, 9).Trim()
        DocAuto(4) = lRiga.Substring(225, 9).Trim()
        DocAuto(5) = lRiga.Substring(243, 9).Trim()
        DocAuto(6) = lRiga.Substring(261, 9).Trim()
        DocAuto(7) = lRiga.Substring(279, 9).Trim()
        DocAuto(8) = lRiga.Substring(297, 9).Trim()

        ' P counts the groups that produced a Numeratori row and becomes their TipoNumerazione.
        ' PPos points at the numerator field of the current block and moves 18 characters for
        ' every group, empty ones included, so it stays aligned with DocAuto(I).
        P = 0
        PPos = 144
        For I = 0 To DocAuto.GetUpperBound(0)
            ' Reset for each group: only the first letter in a group that matches a type creates a
            ' Numeratori row, and later matches in the same group only receive the same
            ' TipoNumerazione.
            TrovatoDocPer = False
            If DocAuto(I).Length > 0 Then
                For K = 0 To DocAuto(I).Length - 1

                    cTD = Convert.ToChar(DocAuto(I).Substring(K, 1))
                    For Df = 0 To 13
                        If cTD.ToString.ToUpper = gTipoDocumento(Df).Sigla.ToString.ToUpper Then  'cerca la sigla del documento

                            If Not TrovatoDocPer Then

                                ' Example: group 0 names a known type, group 1 is blank and group
                                ' 2 names another. Group 0 gets P = 1, with its numerator at 144
                                ' and its number at 146. Group 2 gets P = 2, with its numerator at
                                ' 180 and its number at 182, and group 1 adds nothing.
                                P += 1

                                '-------------------------- TIPI NUMERATORI -----------------------------------------------
                                R = lDs.Tables("Numeratori").NewRow
                                'scarica solo gli anni dell'agente interno corrente
                                R("TipoElaborazione") = "1"
                                ' A row is built for every agent line, not only for gCodAgente;
                                ' all of them collect in lDs until the Agenti section hands them
                                ' to PopolaTabella.
                                R("Agente") = lRiga.Substring(1, 3).Trim
                                R("Annullato") = ConvBool(lRiga.Substring(4, 1).Trim)
                                R("TipoNumerazione") = P.ToString
                                R("TipiDocumento") = DocAuto(I)
                                ' The 4-character year at 140 is shared by all nine groups of the
                                ' line.
                                R("Anno") = lRiga.Substring(140, 4).Trim
                                R("Numeratore") = lRiga.Substring(PPos, 2).Trim
                                R("Numero") = lRiga.Substring((PPos + 2), 7).Trim
                                lDs.Tables("Numeratori").Rows.Add(R)
                                TrovatoDocPer = True
                                '------------------------------------------------------------------------------------------

                            End If
                            'tipo numerazione
                            gTipoDocumento(Df).TipoNumerazione = Convert.ToChar(P.ToString)


                        End If
                    Next
                Next
            End If
            ' 2 + 7 + 9 is the width of one block: numerator, number and letters.
            PPos += 2 + 7 + 9
        Next


    End Sub

    ''' <summary>
    ''' Runs every import section in a fixed order against a copy of the database, then swaps the
    ''' copy in. Most sections follow one pattern: fetch an empty table with the target's columns
    ''' into lDs, add a TipoElaborazione column, read the file as code page 1252, pad each accepted
    ''' line to its record length, cut the fields by position, then hand each row to PopolaTabella
    ''' with a key filter. Articoli, Assortimenti and Frequenti insert straight through SQL instead.
    ''' In the hand-written sections, an error on a line is shown with its line number and reading
    ''' goes on with the next line.
    ''' </summary>
    Private Sub Elabora()


        ' Set once any discount campaign head or row is handed on; at the end it adds the -96
        ' pseudo category.
        Dim Magic_Box As Boolean = False        'modificato il 05/03/2004

        ' Per-type settings for the TipiDocumento insert: they are set to defaults for each
        ' enabled type and then adjusted by index.
        Dim DocPerCliente As Boolean
        Dim DocPerAME As Boolean
        Dim DocVettura As Boolean
        Dim DocScarico As Boolean
        Dim RaboccoCamion As Boolean
        Dim VisibileInElenco As Boolean
        Dim VisualizzaPrezzi As Boolean
        Dim StampaPrezzi As Boolean
        Dim ClienteNuovo As Boolean
        Dim DocDef As Boolean

        ' Sign values inserted as bare SQL numbers: "1", "-1" or "0".
        Dim pSegnoValore As String
        Dim pSegnoScarico As String

#Region "Dichiarazioni"

        ' One command object reused for all direct inserts of Articoli, Assortimenti and
        ' Frequenti.
        Dim Cmd As New SqlCeCommand

        Dim DBConn As String
        Dim DBFile As String
        Dim Valore As String
        Dim FileRecord As String
        Dim v As String
        Dim sQuery As String

        Dim I As Integer
        Dim K As Short
        Dim NFile As Integer
        Dim R As DataRow
        Dim CampagnaSconto As String
        Dim CampagnaOmaggio As String
        Dim TipoCampagna As String
        Dim CampagnaOmaggiQtaFC As Integer
        Dim CampagnaOmaggiQtaMI As Integer
        Dim Riga As String
        ' Running key for campaign heads and rows. It is reset to 0 at the start of each campaign
        ' section, so the keys restart at 1 in every section.
        Dim NumDistinta As Integer

        ' Reused VALUES buffer for the direct inserts, emptied before each line is built.
        Dim sb As New System.Text.StringBuilder(1500)
#End Region

        FileImport(idxFI.Agenti) = "PAAGE." & gCodAgente
        FileImport(idxFI.Articoli) = "PAART." & gCodAgente
        FileImport(idxFI.Barcodes) = "PABAR." & gCodAgente
        FileImport(idxFI.Clienti) = "PACLI." & gCodAgente
        FileImport(idxFI.ClientiAltro) = "PACLA." & gCodAgente
        FileImport(idxFI.CategorieArticolo1) = "PACAA." & gCodAgente
        FileImport(idxFI.CategorieArticolo2) = "PACAL." & gCodAgente
        FileImport(idxFI.ScontiCliArt) = "PASCA." & gCodAgente
        FileImport(idxFI.CampagneScontiTeste) = "PACTE." & gCodAgente
        FileImport(idxFI.CampagneScontiRighe) = "PACRI." & gCodAgente
        ' Same file name as CampagneScontiTeste: the head file is read twice, once keeping the
        ' lines with "S" at position 2 and once keeping all the others.
        FileImport(idxFI.CampagneOmaggiTeste) = "PACTE." & gCodAgente
        FileImport(idxFI.CampagneOmaggiRighe) = "PAOMA." & gCodAgente     '(modificato il 04/03/2004)
        FileImport(idxFI.Vendibilita) = "PAVEN." & gCodAgente
        FileImport(idxFI.Listini) = "PALIS." & gCodAgente               'modificato il 28/04/04
        FileImport(idxFI.Assortimenti) = "PAASS." & gCodAgente
        FileImport(idxFI.Sospesi) = "PASOS." & gCodAgente
        FileImport(idxFI.CausaliMV) = "PACMV." & gCodAgente
        FileImport(idxFI.Pagamenti) = "PACPA." & gCodAgente
        FileImport(idxFI.ConsegnaCT) = "PACCT." & gCodAgente
        FileImport(idxFI.Giri) = "PAGIR." & gCodAgente
        FileImport(idxFI.CausaliMM) = "PACMM." & gCodAgente
        FileImport(idxFI.Frequenti) = "PAFRE." & gCodAgente             'modificato il 04/03/2005
        FileImport(idxFI.DettaglioFrequenti) = "PADFR." & gCodAgente    'modificato il 04/03/2005
        FileImport(idxFI.Sconti) = "PASCO." & gCodAgente                'modificato il 19/05/2005

        FileImport(idxFI.CodiciIva) = "PACIV." & gCodAgente             'MODIFICATO IL 30/09/2005
        FileImport(idxFI.Consegnatari) = "PACON." & gCodAgente            'modificato il 02/01/2006

        ' Rebuilt from gTipoDocumento before the agent file is read, so DocAbilitati starts from
        ' the types enabled by the previous configuration.
        DocTutti = ""
        DocAbilitati = ""

        'TIPO DOCUMENTO
        For I = 0 To 13
            DocTutti = DocTutti + gTipoDocumento(I).Sigla
            If gTipoDocumento(I).Abilitato Then
                DocAbilitati = DocAbilitati + gTipoDocumento(I).Sigla
            End If
        Next   'estrae tutti e i documenti attivi

        ' Divisor for the progress bar. Twenty-five steps raise PercentualeValore, so the bar
        ' reaches exactly 100 at the last one; after Agenti it shows 1 / 25 × 100 = 4. Adding
        ' another step without raising this value would push the bar past 100.
        Dim Percentuale As Short = 25       '100% per 4 gruppi    modificato il 17/09/2003
        Dim PercentualeValore As Integer = 0


        'importa su una copia temporanea del database
        'e infine, dopo aver terminato l'import copia il file sdf su DatabaseFile

        Dim StorageCardPath As String
        ' The import runs on a copy kept in a temp folder of the data folder (the storage card when
        ' there is one). gDatabaseFile is replaced only after every section has finished, so an
        ' import that stops midway leaves the live database as it was.
        StorageCardPath = Path.Combine(gPath, "temp")

        ' The temp folder is created if it is missing. File.Delete on a missing file does not
        ' throw, so the first run, when no temp copy exists yet, needs no special case.
        If Not Directory.Exists(StorageCardPath) Then Directory.CreateDirectory(StorageCardPath)
        DBFile = Path.Combine(StorageCardPath, gAppName + ".sdf")       'cancella il file su storage card
        DBConn = "Data source=" + DBFile + "; SSCE:Database Password=" + "<db-password>"
        ' The current connection is closed before the copy, so no open connection holds either
        ' database file while it is copied.
        CloseDBConnection()
        File.Delete(DBFile)                                             'COPIA IL DATABASE IN STORAGE CARD ED EFFETTUA L IMPORTAZIONE LI'
        File.Copy(gDatabaseFile, DBFile, True)
        ' OpenDBConnection is given the temp copy's connection string, and the direct inserts
        ' below use gConn. The live file is not touched again until the swap at the end.
        OpenDBConnection(DBConn)

        ' Code page 1252 is used for every fixed-width file, so accented letters in names and
        ' descriptions are read as the host wrote them.
        Dim ENCDos As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)

        ' Flags set by the sections whose data gives rise to the pseudo categories -99, -98 and
        ' -97 at the end.
        Dim FrequentiPopolati As Boolean = False
        Dim MatricePopolata As Boolean = False
        Dim OmaggiPopolati As Boolean = False

        ' TipoRecord is shared by all sections. The first non-empty line read anywhere sets it
        ' from its first character. Later sections that check it throw on a line whose first
        ' character differs, and the per-line handler reports that line. Only the value "2" lets
        ' those sections build rows.
        Dim TipoRecord As String = ""           'modificato il 04/03/2004

        'TIPI CLIENTE 
        cTabella.Text = "TipiClienti"
        Application.DoEvents()
        ' Four fixed customer types are inserted on every import; only P is selectable, and every
        ' imported client gets type P.
        EseguiSQL("INSERT INTO TipiClienti (TipoCliente, Descrizione, Selezionabile) VALUES ('P', 'Primario', 1)", True)
        EseguiSQL("INSERT INTO TipiClienti (TipoCliente, Descrizione, Selezionabile) VALUES ('S', 'Secondario', 0)", True)
        EseguiSQL("INSERT INTO TipiClienti (TipoCliente, Descrizione, Selezionabile) VALUES ('R', 'Referente', 0)", True)
        EseguiSQL("INSERT INTO TipiClienti (TipoCliente, Descrizione, Selezionabile) VALUES ('F', 'Fatturazione', 0)", True)


        '
        '---------------------------------------------------------------------------------------------
#Region "Agenti"
        '
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        ' Start time shown on screen; the finish time is added under it once all sections are
        ' done.
        bTempo.Text = Now.ToString
        cTabella.Text = "Agenti"
        Application.DoEvents()
        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.Agenti))

        If File.Exists(FileRecord) Then

            ' WHERE 0=1 returns no rows, so only the table's columns arrive. TipoElaborazione is
            ' an extra column that exists only in the dataset, and every row built here sets it to
            ' 1.
            v = "SELECT * FROM Agenti WHERE 0=1"
            FillDataSet(lDs, v, "Agenti")
            lDs.Tables("Agenti").Columns.Add("TipoElaborazione", GetType(System.Int16))

            ' Numeratori has to exist in lDs before the loop, because TipiDocumento_e_Numeratori
            ' adds rows to it while the agent lines are read.
            v = "SELECT * FROM Numeratori WHERE 0=1"
            FillDataSet(lDs, v, "Numeratori")
            lDs.Tables("Numeratori").Columns.Add("TipoElaborazione", GetType(System.Int16))

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            ' Peek returns -1 at the end of the stream, which ends the loop.
            While TR.Peek > 0

                NFile += 1
                ' NFile counts physical lines, blank ones included, so the number shown in an
                ' error message matches the line's place in the file.
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 Then

                            'memorizza il tipo record corrente
                            If TipoRecord = "" Then TipoRecord = Riga.Substring(0, 1)

                            ' Lines longer than 544 characters do not become an Agenti row.
                            ' Padding shorter lines to 544 lets every Substring below work on
                            ' lines whose trailing blanks were trimmed.
                            If TipoRecord = "2" And Riga.Length <= 544 Then             'modificato 19/01/2004 anagrafica lunga 544
                                Riga = Riga.PadRight(544, " "c)

                                R = lDs.Tables("Agenti").NewRow

                                R("TipoElaborazione") = "1"
                                ' Field positions: agent at 1 (3 characters), cancelled flag at 4,
                                ' code at 5 (15), name at 20 (50), phone at 70 (20), message at 90
                                ' (50). From 140, the year and the nine numbering blocks run up to
                                ' 305, and the truck plate starts right after them, at 306.
                                R("Agente") = Riga.Substring(1, 3).Trim
                                R("Annullato") = ConvBool(Riga.Substring(4, 1).Trim)
                                R("Codice") = Riga.Substring(5, 15).Trim
                                R("RagioneSociale") = Riga.Substring(20, 50).Trim
                                R("Telefono") = Riga.Substring(70, 20).Trim
                                R("Messaggio") = Riga.Substring(90, 50).Trim
                                R("TargaCamion") = Riga.Substring(306, 12).Trim
                                ' Kilometre counters start at 0 on every import.
                                R("KmInizio") = 0
                                R("KmFine") = 0

                                Valore = Riga.Substring(318, 9).Trim()

                                ' Document field at 318, 9 characters wide: blank keeps
                                ' DocAbilitati as it is, "*" enables every type, and anything else
                                ' is taken as the list of letters to enable.
                                Select Case Valore
                                    Case ""                                               'modificato il 12/03/2006
                                        'mantiene i documenti abilitati correnti
                                    Case "*"
                                        DocAbilitati = DocTutti
                                    Case Else
                                        'prende i tipi dei documenti abilitati 14/04/2004          S97 o N1204136789 o F3560 o *****
                                        DocAbilitati = Valore
                                End Select

                                ' Each row stores DocAbilitati as it stands after its own line, so
                                ' with several agent lines a blank field inherits whatever the
                                ' line before left.
                                R("DocAbilitati") = DocAbilitati

                                'tipo gestione modifica prezzi
                                R("ModPrezzi") = ConvBool(Riga.Substring(327, 1).Trim)
                                ' Management type: P, T and E are kept, and anything else, blank
                                ' included, becomes T. The value is stored in gTipoGestione and
                                ' decides, at the end of Elabora, whether campaign stock is
                                ' recalculated and whether the post-import checks and dialog run.
                                Valore = Riga.Substring(328, 1).Trim
                                If Valore = "P" Or Valore = "T" Or Valore = "E" Then
                                    gTipoGestione = Valore
                                Else
                                    gTipoGestione = "T"                                          'modif 30/01/2004
                                End If
                                R("TipoGestione") = gTipoGestione

                                ' Year, month and day come from 329, 333 and 335. Text that is not
                                ' a number makes the conversion throw, and the handler reports the
                                ' line.
                                R("DataServer") = DateSerial(Riga.Substring(329, 4).Trim, Riga.Substring(333, 2).Trim, Riga.Substring(335, 2).Trim)

                                'segnale disponibile (modificato il 11/01/2005)
                                R("ModSconti") = ConvBool(Riga.Substring(337, 1).Trim)

                                'agente sostitutivo (modificato il 03/08/2005)
                                R("AgenteSostitutivo") = Riga.Substring(338, 3).Trim                 'agente sostitutivo attuale
                                ' "000" means no substitute; any other code overwrites
                                ' gCodAgenteSostitutivo.
                                If Riga.Substring(338, 3).Trim <> "000" Then
                                    gCodAgenteSostitutivo = Convert.ToString(R("AgenteSostitutivo"))
                                End If

                                'numero distinta 
                                R("NumDistinta") = CShort(Riga.Substring(341, 5).Trim) + 1   'modificato il 13/12/2006                '05/10/05

                                'messaggio aggiuntivo (modificato il 27/10/06)
                                R("MessaggioAgg") = Riga.Substring(346, 99).Trim
                                ' The extra message is two 99-character pieces, at 346 and 445.
                                ' They are trimmed separately and joined without a separator; 445
                                ' + 99 = 544 is the end of the record.
                                R("MessaggioAgg") = Convert.ToString(R("MessaggioAgg")) + Riga.Substring(445, 99).Trim       'modificato il 27/10/06

                                ' The substitute's name is kept only when the device's own code
                                ' equals gCodAgenteSostitutivo as it stands after this line.
                                If gCodAgente = gCodAgenteSostitutivo Then
                                    'è il caso solo quando si è da importare un agente in sostituzione di quello precedentemente definito
                                    gDesAgenteSostitutivo = Riga.Substring(20, 50).Trim
                                End If

                                lDs.Tables("Agenti").Rows.Add(R)

                            End If

                            ' Runs for every non-empty line, including lines that were not turned
                            ' into an Agenti row above.
                            TipiDocumento_e_Numeratori(TipoRecord, Riga)              'ATTENZIONE MODIFICATO IL 04/03/2004

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Agenti. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            ' Rows are handed on only after the whole file has been read. Each call gets the table
            ' name, a filter naming the row by its agent code, and the row's 1-based position.
            For I = 0 To lDs.Tables("Agenti").Rows.Count - 1
                PopolaTabella(lDs.Tables("Agenti").Rows(I), "Agenti", "Agente = " & Convert.ToString(lDs.Tables("Agenti").Rows(I).Item("Agente")), I + 1)
            Next
            ' Removing the table once its rows are handed on leaves lDs holding only the section
            ' in progress.
            lDs.Tables.Remove("Agenti")

            For I = 0 To lDs.Tables("Numeratori").Rows.Count - 1
                PopolaTabella(lDs.Tables("Numeratori").Rows(I), "Numeratori", "Agente = " & Convert.ToString(lDs.Tables("Numeratori").Rows(I).Item("Agente")), I + 1)
            Next
            lDs.Tables.Remove("Numeratori")
        End If

#End Region
        '-----------------------------------------------------------------------------------------
        '
        'TipiDocumento
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "TipiDocumento"
        Application.DoEvents()

        'aggiunto in base al tipo di gestione (30/01/2004)

        For I = 0 To 13
            ' Only enabled types get an INSERT here, so the enabled set decided by the agent lines
            ' is what reaches TipiDocumento.
            If gTipoDocumento(I).Abilitato Then

                ' Starting values for every index not listed in the Select below.
                DocPerCliente = True
                DocPerAME = True
                DocVettura = True
                DocScarico = False
                VisualizzaPrezzi = True
                pSegnoValore = "1"
                pSegnoScarico = "1"
                VisibileInElenco = False
                RaboccoCamion = True
                StampaPrezzi = True
                ClienteNuovo = True
                DocDef = gTipoDocumento(I).DocumentoDiDefault


                ' The indices are fixed positions in gTipoDocumento. Index 4 turns both signs to
                ' -1. Indices 10 to 13 switch off prices, value, vettura and truck top-up, set
                ' both signs to 0, and are never the default. VisibileInElenco is true only for
                ' index 10.
                Select Case I
                    Case 5          'reso
                        DocPerAME = False
                        ClienteNuovo = False
                    Case 6          'omaggi
                        DocScarico = True
                        DocPerAME = False
                        ClienteNuovo = False
                    Case 2          'accordo
                        ClienteNuovo = False
                    Case 4          'assegnazione
                        pSegnoValore = "-1"
                        pSegnoScarico = "-1"
                    Case 7          'disponibilita              
                        DocPerAME = False
                    Case 10, 11, 12, 13      'disponibile standard, retrodatato, cliente nuovo, scarico spesa (modificato il 05/03/2004)    
                        DocPerAME = False
                        DocVettura = False
                        VisualizzaPrezzi = False
                        pSegnoValore = "0"
                        pSegnoScarico = "0"
                        VisibileInElenco = I = 10
                        RaboccoCamion = False           'modificato il 02/04/2004       
                        StampaPrezzi = False
                        ClienteNuovo = False
                        DocDef = False
                End Select

                ' Values are matched to the 20-column list by position, not by variable name.
                ' DocPerCliente fills GestioneNumerazione, DocPerAME GestioneGiacenze, DocVettura
                ' GestioneCliente, DocScarico GestioneDataConsegna and VisualizzaPrezzi
                ' GestioneValore. Then VisibileInElenco fills RabboccoCamion, RaboccoCamion
                ' VisibileInElenco, StampaPrezzi VisualizzaPrezzi, ClienteNuovo StampaPrezzi,
                ' AbilitatoNuovoCliente ClienteNuovo and DocDef TipoDefault. Keep this pairing
                ' when editing either list.
                EseguiSQL("INSERT INTO TipiDocumento " & _
                        "(TipoDocumento, Descrizione, TipoNumerazione, GestioneNumerazione, GestioneBarcode, " & _
                            "GestioneGiacenze, GestioneCliente, GestioneDataConsegna, GestioneValore, TipoValorizzazione, " & _
                            "GestioneIVA, GestionePagamenti, SegnoValore, SegnoScarico, RabboccoCamion, " & _
                            "VisibileInElenco, VisualizzaPrezzi, StampaPrezzi, ClienteNuovo, TipoDefault) " & _
                        "VALUES ('" & gTipoDocumento(I).Sigla & "', " & _
                        "'" & gTipoDocumento(I).Descrizione & "', " & _
                        "'" & gTipoDocumento(I).TipoNumerazione & "', " & _
                        StringBoolean(DocPerCliente) & ", 0, " & _
                        StringBoolean(DocPerAME) & ", " & _
                        StringBoolean(DocVettura) & ", " & _
                        StringBoolean(DocScarico) & ", " & _
                        StringBoolean(VisualizzaPrezzi) & ", " & _
                        "'" & gTipoDocumento(I).TipoValorizzazione.ToString & "', " & _
                        StringBoolean(gTipoDocumento(I).GestioneIVA) & ", " & _
                        StringBoolean(gTipoDocumento(I).GestionePagamenti) & ", " & _
                        pSegnoValore & ", " & _
                        pSegnoScarico & ", " & _
                        StringBoolean(VisibileInElenco) & ", " & _
                        StringBoolean(RaboccoCamion) & ", " & _
                        StringBoolean(StampaPrezzi) & ", " & _
                        StringBoolean(ClienteNuovo) & ", " & _
                        StringBoolean(gTipoDocumento(I).AbilitatoNuovoCliente) & ", " & _
                        StringBoolean(DocDef) & ")", True)

            End If
        Next
#Region "DBVersion"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        'aggiorna la versione del database
        cTabella.Text = "DBVersion"
        Application.DoEvents()

        ' Stores TipoRecord as it is at this point, when only the Agenti file can have set it. An
        ' import without that file therefore stores an empty value, even if a later section sets
        ' TipoRecord.
        EseguiSQL("UPDATE DBVersion SET Version = '" & gDBVersion & "', " & _
                                       "TipoRecord = '" & Replace(TipoRecord, "'", "''") & "'", True)
#End Region


#Region "Articoli"

        '
        '---------------------------------------------------------------------------------------
        PremiTasto()

        cTabella.Text = "Articoli"
        Application.DoEvents()

        ' ListinoPopolato becomes true as soon as the Articoli file has been read, which adds the
        ' -95 pseudo category at the end; PrezzoMancante records that a loaded article has no base
        ' price.
        Dim ListinoPopolato As Boolean = False
        Dim PrezzoMancante As Boolean = False
        Dim PrezzoBase As Double

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.Articoli))
        If File.Exists(FileRecord) Then
            v = "SELECT * FROM Articoli WHERE 0=1"
            FillDataSet(lDs, v, "Articoli")
            lDs.Tables("Articoli").Columns.Add("TipoElaborazione", GetType(System.Int16))

            v = "SELECT * FROM Progressivi WHERE 0=1"
            FillDataSet(lDs, v, "Progressivi")
            lDs.Tables("Progressivi").Columns.Add("TipoElaborazione", GetType(System.Int16))

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)

            'modif. e messo in APPEND tutto ciò che è COSTANTE
            'modificato il 09/02/09
            Dim sbAppend As New System.Text.StringBuilder(2000)
            sbAppend.Append("INSERT INTO Articoli (Articolo, Annullato, Codice, Descrizione, TipoArticolo, ")

            sbAppend.Append("CategoriaArticolo1,CategoriaArticolo2,CategoriaArticolo3,CategoriaArticolo4,ClasseScontoArticolo, ")

            sbAppend.Append("UnitaMisura, NumDecimali, UnitaMisura2, NumDecimali2, QtaProposta, PezziPesoConfezione, UnitaConversione, ")

            sbAppend.Append("AliquotaIVA, CodiceIVA, GestioneLotto, Messaggio, Barcode, PrezzoLordo, PrezzoNetto, PrezzoPubblico, ")
            sbAppend.Append("PrezzoUVE, CampagnaSconto, CausaleSconto1, PercSconto1, CausaleSconto2, PercSconto2, CausaleSconto3, ")
            sbAppend.Append("PercSconto3, PrezzoUFF1, PrezzoUFF2, PrezzoUFF3, PrezzoUFF4, PrezzoUFF5, GruppoSconti, CodiceFornitore, ")

            ' 42 columns in all; the VALUES built below must supply exactly 42 items, in the same
            ' order.
            sbAppend.Append("Peso, CausaliPermesse) ")

            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 Then


                            ' Unlike the Agenti section, a line whose first character differs from
                            ' the established TipoRecord throws here; it is reported, and no row
                            ' is made from it.
                            If TipoRecord = "" Then
                                TipoRecord = Riga.Substring(0, 1)
                            Else
                                If TipoRecord <> Riga.Substring(0, 1) Then
                                    Throw New Exception("TIPOLOGIA record errata!")
                                End If
                            End If


                            'memorizza il tipo record corrente
                            If TipoRecord = "2" And Riga.Trim.Length > 2 And Riga.Length <= 387 Then   'modificato il 18/09/2003       'modificato il 09/02/2009
                                ' Lines that are 2 characters or shorter after trimming, or longer
                                ' than 387, are skipped without a message; accepted lines are
                                ' padded so that every field can be cut.
                                Riga = Riga.PadRight(387, " "c)       'modificato il 09/02/2009

                                'modificato il 09/02/2009
                                'modif. e messo in APPEND tutto ciò che è COSTANTE
                                If sb.Length > 0 Then sb.Remove(0, sb.Length)
                                sb.Append(" VALUES (")
                                ' The article code at 1 is written as a plain number literal.
                                ' Blank text comes back unchanged, which leaves an empty slot in
                                ' VALUES; the database then rejects the insert, and the inner
                                ' handler shows its message.
                                sb.Append(LetteraleNumerico(Riga.Substring(1, 4).Trim) & ", ")
                                ' Annullato is always written as 0 for imported articles.
                                sb.Append("0, ")
                                ' Text fields are trimmed and their single quotes doubled, so a
                                ' name such as L'ARTE ends up as 'L''ARTE' inside the literal.
                                sb.Append("'" + Replace(Riga.Substring(6, 15).Trim, "'", "''") & "', ")
                                sb.Append("'" + Replace(Riga.Substring(21, 50).Trim, "'", "''") & "', ")
                                sb.Append("'" + Replace(Riga.Substring(220, 1).Trim, "'", "''") & "', ")        'modificato il 25/10/2007
                                ' The four category codes at 71, 74, 77 and 80 go through CShort,
                                ' so a blank or non-numeric field throws and the whole line is
                                ' reported and skipped.
                                sb.Append(CShort(Riga.Substring(71, 3).Trim) & ", ")
                                sb.Append(CShort(Riga.Substring(74, 3).Trim) & ", ")
                                sb.Append(CShort(Riga.Substring(77, 3).Trim) & ", ")
                                sb.Append(CShort(Riga.Substring(80, 3).Trim) & ", ")

                                sb.Append(CShort(Riga.Substring(83, 4).Trim) & ", ")

                                sb.Append("'" + Replace(Riga.Substring(195, 2).Trim, "'", "''") & "', ")          'modificato il 07/01/05
                                sb.Append(LetteraleNumerico(Riga.Substring(197, 1).Trim) & ", ")


                                ' Every article gets an empty UnitaMisura2, and 0 for NumDecimali2
                                ' and QtaProposta.
                                sb.Append("'', ")
                                sb.Append("0, ")            'modificato il 17/03/2004
                                sb.Append("0, ")
                                ' Scaled numbers are divided by a power of ten, printed in the
                                ' current culture, and any comma is turned into a dot so the SQL
                                ' literal stays valid. For example, "000000000001500" / 1000 gives
                                ' 1.5, which a comma-decimal culture prints as 1,5 and the Replace
                                ' turns into 1.5.
                                sb.Append(Replace((CInt(Riga.Substring(198, 15).Trim) / 1000).ToString, ",", ".") & ", ")
                                sb.Append(Replace((CInt(Riga.Substring(213, 4).Trim) / 100).ToString, ",", ".") & ", ")          'modificato il 27/02/2005
                                sb.Append(Replace((CInt(Riga.Substring(87, 4).Trim) / 100).ToString, ",", ".") & ", ")
                                sb.Append("'" + Replace(Riga.Substring(91, 4).Trim, "'", "''") & "', ")
                                ' GestioneLotto is the single digit at 251.
                                sb.Append(CInt(Riga.Substring(251, 1).Trim) & ", ")

                                sb.Append("'" + Replace(Riga.Substring(272, 80).Trim, "'", "''") & "', ")
                                sb.Append("'" + Replace(Riga.Substring(221, 30).Trim, "'", "''") & "', ")
                                ' PrezzoLordo, PrezzoNetto, PrezzoPubblico and PrezzoUVE are
                                ' written as 0, and the campaign and discount slots that follow
                                ' are written blank or 0.
                                sb.Append("0, ")
                                sb.Append("0, ")
                                sb.Append("0, ")


                                sb.Append("0, ")            'modificato il 22/05/2006      
                                sb.Append("'', ")
                                sb.Append("'', ")
                                sb.Append("0, ")
                                sb.Append("'', ")
                                sb.Append("0, ")
                                sb.Append("'', ")
                                sb.Append("0, ")

                                'prezzi al pubblico                             'modificato 09/02/2009
                                PrezzoBase = CInt(Riga.Substring(95, 17).Trim) / 100000
                                ' The first of the five office prices, 17 characters at 95 scaled
                                ' by 100000, is also kept as PrezzoBase; for example, 150000 gives
                                ' 1.5. The other four start at 112, 129, 146 and 163.
                                sb.Append(Replace((CInt(Riga.Substring(95, 17).Trim) / 100000).ToString, ",", ".") & ", ")
                                sb.Append(Replace((CInt(Riga.Substring(112, 17).Trim) / 100000).ToString, ",", ".") & ", ")
                                sb.Append(Replace((CInt(Riga.Substring(129, 17).Trim) / 100000).ToString, ",", ".") & ", ")
                                sb.Append(Replace((CInt(Riga.Substring(146, 17).Trim) / 100000).ToString, ",", ".") & ", ")
                                sb.Append(Replace((CInt(Riga.Substring(163, 17).Trim) / 100000).ToString, ",", ".") & ", ")

                                sb.Append("'" + Replace(Riga.Substring(217, 3).Trim, "'", "''") & "', ")
                                sb.Append("'" + Replace(Riga.Substring(352, 15).Trim, "'", "''") & "', ")            'modificato il 30/04/2005
                                sb.Append(Replace((CInt(Riga.Substring(367, 15).Trim) / 1000).ToString, ",", ".") & ", ")
                                ' The last item has no trailing comma; the closing parenthesis
                                ' follows.
                                sb.Append("'" + Replace(Riga.Substring(382, 4).Trim, "'", "''") & "'")
                                sb.Append(")")          'modificato il 09/02/2009
                                ' The command is bound to gConn for every row. When an insert
                                ' fails, the message is shown and the Progressivi row below is
                                ' still built for that line.
                                Cmd.Connection = gConn
                                Cmd.CommandText = sbAppend.ToString & sb.ToString

                                Try
                                    Cmd.ExecuteNonQuery()
                                Catch ex As Exception
                                    MessageBox.Show(ex.Message)
                                End Try

                                'tabella dei progressivi

                                R = lDs.Tables("Progressivi").NewRow

                                R("TipoElaborazione") = "1"
                                R("Articolo") = Riga.Substring(1, 4).Trim
                                ' A Progressivi row is identified by article plus lot; the lot is
                                ' 20 characters at 252.
                                R("Lotto") = Riga.Substring(252, 20).Trim

                                'modificato il 09/02/2009
                                Dim QtaCar As Double = (CInt(Riga.Substring(180, 15).Trim) / 1000)
                                ' The loaded quantity is 15 digits at 180, in thousandths; for
                                ' example, 000000000012500 is 12.5. When gGestioneBollaXE is NO it
                                ' becomes both the initial and the available quantity, with 0 in
                                ' QtaCarico; otherwise it goes only into QtaCarico, and the other
                                ' two start at 0.
                                If gGestioneBollaXE = gBollaXE.NO Then
                                    'Salta il caso si gestisca esclusivamente il numero di bolla fissa della 
                                    'FC e la non gestione della disponibilita.
                                    R("QtaIniziale") = CInt(Riga.Substring(180, 15).Trim) / 1000            'data carico? 27/02/2008
                                    R("QtaDisponibile") = CInt(Riga.Substring(180, 15).Trim) / 1000         'gestione disponibilita modificato 09/02/2009
                                    R("QtaCarico") = 0
                                Else
                                    R("QtaIniziale") = 0
                                    R("QtaDisponibile") = 0
                                    R("QtaCarico") = CInt(Riga.Substring(180, 15).Trim) / 1000
                                End If

                                R("QtaRiordino") = 0

                                R("CaricatoProgressivo") = 0
                                R("QtaMovMercePositiva") = 0
                                R("QtaMovMerceNegativa") = 0
                                R("QtaInventarioPositiva") = 0
                                R("QtaInventarioNegativa") = 0

                                lDs.Tables("Progressivi").Rows.Add(R)

                                'articoli caricati con prezzo 0
                                If QtaCar > 0 AndAlso PrezzoBase = 0 Then PrezzoMancante = True
                            End If

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Articoli. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try


            End While
            TR.Close()

            ' Set whenever the file exists, even if none of its lines was accepted.
            ListinoPopolato = True

            For I = 0 To lDs.Tables("Progressivi").Rows.Count - 1
                ' Each Progressivi row is handed on with a filter on its article and lot.
                PopolaTabella(lDs.Tables("Progressivi").Rows(I), "Progressivi", "Articolo = " & Convert.ToString(lDs.Tables("Progressivi").Rows(I).Item("Articolo")) & " AND Lotto = " & Convert.ToString(lDs.Tables("Progressivi").Rows(I).Item("Lotto")), I + 1)
            Next
            lDs.Tables.Remove("Progressivi")

        End If


#End Region

#Region "Barcodes"
        '
        '---------------------------------------------------------------------------------------
        PremiTasto()

        cTabella.Text = "Barcodes"
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)
        Application.DoEvents()

        ' Barcodes has no hand-written layout: ImportaTabella takes the column names and the field
        ' widths from TabelleDB.xml.
        ImportaTabella(FileImport(idxFI.Barcodes), "Barcodes")

#End Region

#Region "Clienti"
        '
        '---------------------------------------------------------------------------------------
        cTabella.Text = "Clienti"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.Clienti))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM Clienti WHERE 0=1"
            FillDataSet(lDs, v, "Clienti")
            lDs.Tables("Clienti").Columns.Add("TipoElaborazione", GetType(System.Int16))


            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 Then

                            If TipoRecord = "" Then
                                TipoRecord = Riga.Substring(0, 1)
                            Else
                                If TipoRecord <> Riga.Substring(0, 1) Then
                                    Throw New Exception("TIPOLOGIA record errata!")
                                End If
                            End If

                            'memorizza il tipo record corrente
                            If TipoRecord = "2" And Riga.Trim.Length > 2 And Riga.Length <= 491 Then      'modificato il 28/04/2005       'modificato 09/02/2009
                                Riga = Riga.PadRight(491, " "c)       'modificato il 09/02/2009
                                R = lDs.Tables("Clienti").NewRow

                                R("TipoElaborazione") = "1"
                                R("Agente") = Riga.Substring(1, 3).Trim
                                R("Cliente") = Riga.Substring(4, 5).Trim
                                ' Every imported client is a primary client; the other customer
                                ' types inserted at the start are not produced by this section.
                                R("TipoCliente") = "P"
                                R("Annullato") = ConvBool(Riga.Substring(9, 1).Trim)
                                R("Selezionabile") = True
                                ' A cancelled client is still imported but cannot be selected.
                                If Convert.ToBoolean(R("Annullato")) Then R("Selezionabile") = False
                                R("Codice") = Riga.Substring(10, 15).Trim
                                R("RagioneSociale1") = Riga.Substring(25, 50).Trim
                                R("RagioneSociale2") = ""                                        'modificato il 30/04/2005
                                R("Indirizzo") = Riga.Substring(75, 50).Trim
                                R("Cap") = Riga.Substring(125, 9).Trim
                                R("Localita") = Riga.Substring(134, 50).Trim                    'modificato il 19/01/05
                                R("Comune") = Riga.Substring(184, 50).Trim
                                R("Provincia") = Riga.Substring(234, 2).Trim
                                R("TipoPersona") = Riga.Substring(236, 1).Trim
                                R("CFParIVA") = Riga.Substring(237, 16).Trim
                                R("CliFatt") = 0                                                 'modificato il 19/01/05
                                R("DESTRagSoc") = Riga.Substring(253, 50).Trim
                                R("DESTIndirizzo") = Riga.Substring(303, 50).Trim
                                R("DESTCap") = Riga.Substring(353, 9).Trim
                                R("DESTLocalita") = Riga.Substring(362, 50).Trim
                                R("DESTComune") = Riga.Substring(412, 50).Trim
                                R("DESTProvincia") = Riga.Substring(462, 2).Trim
                                ' Discounts are 5 digits in hundredths: 01050 gives 10.5.
                                R("ScontoTesta") = CInt(Riga.Substring(464, 5).Trim) / 100
                                R("ScontoMerce") = CInt(Riga.Substring(469, 5).Trim) / 100
                                R("TipoScontoMerce") = CInt(Riga.Substring(474, 1).Trim)
                                R("Nuovo") = False                                                'modificato il 13/03/2006
                                R("Modificato") = False                                           'modificato il 13/03/2006
                                R("InHost") = False

                                'FIDO CLIENTE (modificato il 06/03/2007)
                                R("Fido") = CInt(Riga.Substring(475, 15).Trim) / 100
                                lDs.Tables("Clienti").Rows.Add(R)

                            End If

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Clienti. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("Clienti").Rows.Count - 1
                ' Clients are identified by agent plus client code.
                PopolaTabella(lDs.Tables("Clienti").Rows(I), "Clienti", "Agente = " & Convert.ToString(lDs.Tables("Clienti").Rows(I).Item("Agente")) & _
                                                                       " AND Cliente = " & Convert.ToString(lDs.Tables("Clienti").Rows(I).Item("Cliente")), I + 1)
            Next
            lDs.Tables.Remove("Clienti")

        End If

#End Region

#Region "ClientiAltro"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "ClientiAltro"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.ClientiAltro))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM ClientiAltro WHERE 0=1"
            FillDataSet(lDs, v, "ClientiAltro")
            lDs.Tables("ClientiAltro").Columns.Add("TipoElaborazione", GetType(System.Int16))

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 Then

                            If TipoRecord = "" Then
                                TipoRecord = Riga.Substring(0, 1)
                            Else
                                If TipoRecord <> Riga.Substring(0, 1) Then
                                    Throw New Exception("TIPOLOGIA record errata!")
                                End If
                            End If

                            'memorizza il tipo record corrente
                            If TipoRecord = "2" And Riga.Trim.Length > 2 And Riga.Length <= 2213 Then            'modificato il 27/04/2005       'modificato il 09/02/2009
                                ' Accepted lines are at most 2213 characters, where the last note
                                ' block ends (233 + 20 × 99 = 2213); padding to 2214 guarantees
                                ' every field below can be cut.
                                Riga = Riga.PadRight(2214, " "c)       'modificato il 09/02/2009

                                R = lDs.Tables("ClientiAltro").NewRow

                                R("TipoElaborazione") = "1"
                                R("Agente") = Riga.Substring(1, 3).Trim
                                R("Cliente") = Riga.Substring(4, 5).Trim
                                R("Telefono1") = Riga.Substring(9, 15).Trim
                                R("Telefono2") = Riga.Substring(24, 15).Trim
                                R("Fax") = Riga.Substring(39, 15).Trim
                                R("Cellulare") = Riga.Substring(54, 15).Trim
                                R("EMail") = Riga.Substring(69, 25).Trim
                                R("TipoDocumento") = Riga.Substring(94, 1).Trim
                                R("EsenteIVA") = ConvBool(Riga.Substring(95, 1).Trim)
                                R("Classe") = Riga.Substring(96, 2).Trim
                                ' IdxListinoUFF is one digit at 98; a blank there makes CInt
                                ' throw, and the line is reported.
                                R("IdxListinoUFF") = CInt(Riga.Substring(98, 1).Trim)


                                R("Accentrato") = ConvBool(Riga.Substring(214, 1).Trim)
                                R("AgenteAbituale") = CInt(Riga.Substring(215, 3).Trim)
                                R("Attivita") = CInt(Riga.Substring(218, 2).Trim)

                                R("Listino") = Riga.Substring(99, 6).Trim
                                R("CategoriaArticolo1") = Riga.Substring(105, 3).Trim
                                R("SaldoContabile") = CInt(Riga.Substring(108, 15).Trim) / 100
                                R("Pagamento") = Riga.Substring(123, 3).Trim
                                R("FatturatoAnnoPrec") = 0
                                R("FatturatoAnnoCorr") = 0
                                R("QtaAnnoPrec") = 0
                                R("QtaAnnoCorr") = 0
                                R("NumFrigoriferi") = 0
                                R("LunediChiuso") = ConvBool(Riga.Substring(126, 1).Trim)
                                R("MartediChiuso") = ConvBool(Riga.Substring(127, 1).Trim)
                                R("MercolediChiuso") = ConvBool(Riga.Substring(128, 1).Trim)
                                R("GiovediChiuso") = ConvBool(Riga.Substring(129, 1).Trim)
                                R("VenerdiChiuso") = ConvBool(Riga.Substring(130, 1).Trim)
                                R("SabatoChiuso") = ConvBool(Riga.Substring(131, 1).Trim)
                                R("DomenicaChiuso") = ConvBool(Riga.Substring(132, 1).Trim)
                                R("Note") = Riga.Substring(133, 80).Trim
                                R("NoPrzDoc") = ConvBool(Riga.Substring(213, 1).Trim)
                                ' Convert.ToInt16 throws on a blank field, unlike the text fields,
                                ' which are only trimmed.
                                R("ClasseScontoCliente") = Convert.ToInt16(Riga.Substring(220, 4).Trim)
                                R("CodiceIvaEsente") = Convert.ToInt16(Riga.Substring(224, 4).Trim)
                                R("Commissione") = CInt(Riga.Substring(228, 5).Trim) / 100
                                ' The 80-character note from 133 is followed by twenty
                                ' 99-character blocks from 233, each trimmed and appended with no
                                ' separator. Column lookup by name in a DataTable falls back to
                                ' ignoring case, so "note" reaches the same column as "Note".
                                For K = 0 To 19
                                    R("note") = R("note") & Riga.Substring(233 + K * 99, 99).Trim
                                Next
                                lDs.Tables("ClientiAltro").Rows.Add(R)

                            End If

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Clienti Altro. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try
            End While
            TR.Close()

            For I = 0 To lDs.Tables("ClientiAltro").Rows.Count - 1
                PopolaTabella(lDs.Tables("ClientiAltro").Rows(I), "ClientiAltro", "Agente = " & Convert.ToString(lDs.Tables("ClientiAltro").Rows(I).Item("Agente")) & _
                                                                           " AND Cliente = " & Convert.ToString(lDs.Tables("ClientiAltro").Rows(I).Item("Cliente")), I + 1)
            Next
            lDs.Tables.Remove("ClientiAltro")

        End If

#End Region

#Region "CategorieArticolo1"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "CategorieArticolo1"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.CategorieArticolo1))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM CategorieArticolo1 WHERE 0=1"
            FillDataSet(lDs, v, "CategorieArticolo1")
            lDs.Tables("CategorieArticolo1").Columns.Add("TipoElaborazione", GetType(System.Int16))

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        ' No TipoRecord check is made here: any non-empty line of up to 71
                        ' characters becomes a category row, and its first character is not read.
                        If Riga.Length > 0 And Riga.Length <= 71 Then         '4 + 15 + 50 + 2 dopo la fisica                'modificato 09/02/2009
                            Riga = Riga.PadRight(71, " "c)       'modificato il 09/02/2009

                            R = lDs.Tables("CategorieArticolo1").NewRow
                            R("TipoElaborazione") = "1"
                            R("CategoriaArticolo1") = Riga.Substring(1, 3).Trim
                            R("Annullato") = ConvBool(Riga.Substring(4, 1).Trim)
                            R("Codice") = Riga.Substring(5, 15).Trim
                            R("Descrizione") = Riga.Substring(20, 50).Trim
                            lDs.Tables("CategorieArticolo1").Rows.Add(R)

                        End If

                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Categorie Articolo 1. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("CategorieArticolo1").Rows.Count - 1
                PopolaTabella(lDs.Tables("CategorieArticolo1").Rows(I), "CategorieArticolo1", "CategoriaArticolo1 = " & Convert.ToString(lDs.Tables("CategorieArticolo1").Rows(I).Item("CategoriaArticolo1")), I + 1)
            Next
            lDs.Tables.Remove("CategorieArticolo1")

        End If

#End Region

#Region "CategorieArticolo2"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "CategorieArticolo2"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.CategorieArticolo2))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM CategorieArticolo2 WHERE 0=1"
            FillDataSet(lDs, v, "CategorieArticolo2")
            lDs.Tables("CategorieArticolo2").Columns.Add("TipoElaborazione", GetType(System.Int16))

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 And Riga.Length <= 74 Then      '4 + 15 + 50 + 3 dopo la fisica                'modificato 09/02/2009
                            Riga = Riga.PadRight(74, " "c)       'modificato il 09/02/2009

                            R = lDs.Tables("CategorieArticolo2").NewRow
                            R("TipoElaborazione") = "1"
                            R("CategoriaArticolo2") = Riga.Substring(1, 3).Trim
                            R("Annullato") = ConvBool(Riga.Substring(4, 1).Trim)
                            R("Codice") = Riga.Substring(5, 15).Trim
                            R("Descrizione") = Riga.Substring(20, 50).Trim
                            ' Each second-level category names its first-level parent in the 3
                            ' characters at 70.
                            R("CategoriaArticolo1") = Riga.Substring(70, 3).Trim
                            lDs.Tables("CategorieArticolo2").Rows.Add(R)

                        End If

                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Categorie Articolo 2. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("CategorieArticolo2").Rows.Count - 1
                PopolaTabella(lDs.Tables("CategorieArticolo2").Rows(I), "CategorieArticolo2", "CategoriaArticolo2 = " & Convert.ToString(lDs.Tables("CategorieArticolo2").Rows(I).Item("CategoriaArticolo2")), I + 1)
            Next
            lDs.Tables.Remove("CategorieArticolo2")

        End If
#End Region

#Region "Sconti Clienti x Articoli"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        ' This section runs only if TipoRecord is "2" by now. If no earlier file has set it, the
        ' client-article discounts are skipped entirely.
        If TipoRecord = "2" Then
            cTabella.Text = "Sconti Clienti Articoli"
            Application.DoEvents()

            FileRecord = Path.Combine(gImportPath, FileImport(idxFI.ScontiCliArt))

            If File.Exists(FileRecord) Then
                v = "SELECT * FROM ScontiClientiArticoli WHERE 0=1"
                FillDataSet(lDs, v, "ScontiClientiArticoli")
                lDs.Tables("ScontiClientiArticoli").Columns.Add("TipoElaborazione", GetType(System.Int16))

                'apre il file e prende la prima riga di collegamento
                Riga = "" : NFile = 0
                Dim TR As New StreamReader(FileRecord, ENCDos)
                While TR.Peek > 0

                    NFile += 1
                    Riga = TR.ReadLine()
                    Try
                        If Not IsNothing(Riga) Then
                            ' Lines are 20 characters: flag at 1, client at 2, discount group at
                            ' 7, article at 10 and percentage at 14.
                            If Riga.Length > 0 And Riga.Length <= 20 Then                'modificato 09/02/2009
                                Riga = Riga.PadRight(20, " "c)       'modificato il 09/02/2009

                                R = lDs.Tables("ScontiClientiArticoli").NewRow
                                R("TipoElaborazione") = "1"
                                R("Annullato") = ConvBool(Riga.Substring(1, 1).Trim)
                                ' Client and article go through CInt, so a blank in either throws
                                ' and the line is reported.
                                R("Cliente") = CInt(Riga.Substring(2, 5).Trim)
                                R("GruppoArtSconti") = Riga.Substring(7, 3).Trim
                                R("Articolo") = CInt(Riga.Substring(10, 4).Trim)
                                R("PercSconto") = CInt(Riga.Substring(14, 5).Trim) / 100
                                lDs.Tables("ScontiClientiArticoli").Rows.Add(R)

                            End If

                        End If
                    Catch ex As Exception
                        MessageBox.Show("Importa Sconti Clienti-Articoli. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                    End Try

                End While
                TR.Close()

                For I = 0 To lDs.Tables("ScontiClientiArticoli").Rows.Count - 1
                    PopolaTabella(lDs.Tables("ScontiClientiArticoli").Rows(I), "ScontiClientiArticoli", "Cliente = " & Convert.ToString(lDs.Tables("ScontiClientiArticoli").Rows(I).Item("Cliente")) & _
                                                                                      " AND GruppoArtSconti = " & Convert.ToString(lDs.Tables("ScontiClientiArticoli").Rows(I).Item("GruppoArtSconti")) & _
                                                                                      " AND Articolo = " & Convert.ToString(lDs.Tables("ScontiClientiArticoli").Rows(I).Item("Articolo")), I + 1)
                Next
                lDs.Tables.Remove("ScontiClientiArticoli")
            End If
        End If
#End Region

#Region "CampagneScontiTeste"
        '
        '---------------------------------------------------------------------------------------
        PremiTasto()

        cTabella.Text = "Sconti Teste"
        Application.DoEvents()

        ' Heads are numbered from 1 in file order, and this number, not the campaign code, is the
        ' key that the discount rows refer to.
        NumDistinta = 0                                  'modificato 05/10/05
        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.CampagneScontiTeste))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM CampagneScontiTeste WHERE 0=1"
            FillDataSet(lDs, v, "CampagneScontiTeste")
            lDs.Tables("CampagneScontiTeste").Columns.Add("TipoElaborazione", GetType(System.Int16))

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 Then

                            If TipoRecord = "" Then
                                TipoRecord = Riga.Substring(0, 1)
                            Else
                                If TipoRecord <> Riga.Substring(0, 1) Then
                                    Throw New Exception("TIPOLOGIA record errata!")
                                End If
                            End If

                            'memorizza il tipo record corrente
                            If TipoRecord = "2" And Riga.Trim.Length > 2 And Riga.Length <= 57 Then
                                'modificato 30/01/2009
                                Riga = Riga.PadRight(57, " "c)               'modificato il 30/01/2009
                                ' Only lines with "S" at position 2 are discount campaigns; the
                                ' gift section reads the same file and takes all the others.
                                If Riga.Substring(2, 1) = "S" Then
                                    NumDistinta += 1                                               'modificato 05/10/05
                                    R = lDs.Tables("CampagneScontiTeste").NewRow
                                    R("TipoElaborazione") = "1"
                                    R("CampagneScontoTesta") = NumDistinta                         'modificato 05/10/05
                                    R("Annullato") = ConvBool(Riga.Substring(1, 1).Trim)
                                    R("CampagnaSconto") = Riga.Substring(3, 6).Trim
                                    R("Descrizione") = Riga.Substring(9, 30).Trim
                                    ' The start date is at 39 and the end date at 47, each as 4
                                    ' digits of year, 2 of month and 2 of day.
                                    R("DataInizio") = DateSerial(Riga.Substring(39, 4).Trim, Riga.Substring(43, 2).Trim, Riga.Substring(45, 2).Trim)
                                    R("DataFine") = DateSerial(Riga.Substring(47, 4).Trim, Riga.Substring(51, 2).Trim, Riga.Substring(53, 2).Trim)
                                    R("EscludiListiniClienti") = ConvBool(Riga.Substring(55, 1).Trim)
                                    lDs.Tables("CampagneScontiTeste").Rows.Add(R)
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Sconti Teste. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("CampagneScontiTeste").Rows.Count - 1
                ' Set inside the loop, so Magic_Box turns true only when at least one head was
                ' read.
                Magic_Box = True                                'modificato 05/10/05
                ' The rows section looks heads up in CampagneScontiTeste by SQL, so the heads have
                ' to be handed to PopolaTabella before that section runs.
                PopolaTabella(lDs.Tables("CampagneScontiTeste").Rows(I), "CampagneScontiTeste", "CampagnaSconto = '" & Convert.ToString(lDs.Tables("CampagneScontiTeste").Rows(I).Item("CampagnaSconto")) & "'", I + 1)
            Next
            lDs.Tables.Remove("CampagneScontiTeste")

        End If
#End Region

#Region "CampagneScontiRighe"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "Sconti Righe"
        Application.DoEvents()

        NumDistinta = 0
        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.CampagneScontiRighe))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM CampagneScontiRighe WHERE 0=1"
            FillDataSet(lDs, v, "CampagneScontiRighe")
            lDs.Tables("CampagneScontiRighe").Columns.Add("TipoElaborazione", GetType(System.Int16))

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 Then

                            If TipoRecord = "" Then
                                TipoRecord = Riga.Substring(0, 1)
                            Else
                                If TipoRecord <> Riga.Substring(0, 1) Then
                                    Throw New Exception("TIPOLOGIA record errata!")
                                End If
                            End If

                            'memorizza il tipo record corrente
                            If TipoRecord = "2" And Riga.Trim.Length > 2 And Riga.Length <= 66 Then        'modificato 30/01/2009
                                Riga = Riga.PadRight(66, " "c)               'modificato il 30/01/2009
                                ' Looks up the numeric head key by the 6-character campaign code
                                ' at 2. If no head with that code was handed on, ChkNull gives an
                                ' empty string and the line is dropped without a message.
                                CampagnaSconto = ChkNull(EseguiSQL("SELECT CampagneScontoTesta FROM CampagneScontiTeste WHERE CampagnaSconto = '" & Replace(Riga.Substring(2, 6).Trim, "'", "''") & "'", True), "")
                                If CampagnaSconto <> "" Then
                                    ' Row numbers restart at 1 in this section and run across all
                                    ' campaigns, so each row is identified by its head key plus
                                    ' this number.
                                    NumDistinta += 1
                                    R = lDs.Tables("CampagneScontiRighe").NewRow
                                    R("TipoElaborazione") = "1"
                                    R("CampagneScontoTesta") = CLng(CampagnaSconto)
                                    R("CampagneScontoRiga") = NumDistinta
                                    R("Annullato") = ConvBool(Riga.Substring(1, 1).Trim)
                                    R("Cliente") = Riga.Substring(8, 5).Trim
                                    R("Articolo") = Riga.Substring(13, 4).Trim
                                    ' The net price is 17 digits in hundred-thousandths, the two
                                    ' discounts are 5 digits in hundredths, and the minimum
                                    ' quantity is 15 digits in thousandths; the third discount and
                                    ' all causals are left empty.
                                    R("PrezzoNetto") = CInt(Riga.Substring(17, 17).Trim) / 100000
                                    R("PercSconto1") = CInt(Riga.Substring(34, 5).Trim) / 100
                                    R("CausaleSconto1") = ""
                                    R("PercSconto2") = CInt(Riga.Substring(39, 5).Trim) / 100
                                    R("CausaleSconto2") = ""
                                    R("PercSconto3") = 0
                                    R("CausaleSconto3") = ""
                                    R("QtaMinima") = CInt(Riga.Substring(44, 15).Trim) / 1000
                                    ' PrendiX and PaghiY are two-digit counts at 59 and 61.
                                    R("PrendiX") = CInt(Riga.Substring(59, 2).Trim)
                                    R("PaghiY") = CInt(Riga.Substring(61, 2).Trim)
                                    R("ClasseCliente") = Riga.Substring(63, 2).Trim
                                    lDs.Tables("CampagneScontiRighe").Rows.Add(R)

                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Sconti Righe. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("CampagneScontiRighe").Rows.Count - 1
                Magic_Box = True                                 'modificato 05/10/05                            
                PopolaTabella(lDs.Tables("CampagneScontiRighe").Rows(I), "CampagneScontiRighe", "CampagneScontoTesta = " & Convert.ToString(lDs.Tables("CampagneScontiRighe").Rows(I).Item("CampagneScontoTesta")) & _
                                                                                               " AND CampagneScontoRiga = " & Convert.ToString(lDs.Tables("CampagneScontiRighe").Rows(I).Item("CampagneScontoRiga")), I + 1)
            Next
            lDs.Tables.Remove("CampagneScontiRighe")

        End If
#End Region

#Region "CampagneOmaggiTeste"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()
        cTabella.Text = "Campagne Omaggi Teste"
        Application.DoEvents()

        NumDistinta = 0
        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.CampagneOmaggiTeste))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM CampagneOmaggiTeste WHERE 0=1"
            FillDataSet(lDs, v, "CampagneOmaggiTeste")
            lDs.Tables("CampagneOmaggiTeste").Columns.Add("TipoElaborazione", GetType(System.Int16))

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 Then

                            If TipoRecord = "" Then
                                TipoRecord = Riga.Substring(0, 1)
                            Else
                                If TipoRecord <> Riga.Substring(0, 1) Then
                                    Throw New Exception("TIPOLOGIA record errata!")
                                End If
                            End If

                            'memorizza il tipo record corrente
                            If TipoRecord = "2" And Riga.Trim.Length > 2 And Riga.Length <= 57 Then        'modificato 30/01/2009
                                Riga = Riga.PadRight(57, " "c)               'modificato il 30/01/2009
                                ' Every line not marked "S" is a gift campaign. The marker
                                ' character itself is kept as TipoCampagna and decides how the row
                                ' quantities are added up in the next section.
                                If Riga.Substring(2, 1) <> "S" Then
                                    NumDistinta += 1
                                    R = lDs.Tables("CampagneOmaggiTeste").NewRow
                                    R("TipoElaborazione") = "1"
                                    R("CampagnaOmaggiTesta") = NumDistinta
                                    R("Annullato") = ConvBool(Riga.Substring(1, 1).Trim)
                                    R("TipoCampagna") = Riga.Substring(2, 1)
                                    R("CampagnaOmaggio") = Riga.Substring(3, 6).Trim
                                    R("Descrizione") = Riga.Substring(9, 30).Trim
                                    R("DataInizio") = DateSerial(Riga.Substring(39, 4).Trim, Riga.Substring(43, 2).Trim, Riga.Substring(45, 2).Trim)
                                    R("DataFine") = DateSerial(Riga.Substring(47, 4).Trim, Riga.Substring(51, 2).Trim, Riga.Substring(53, 2).Trim)
                                    ' Client, category and quantities start at 0 here; the rows
                                    ' section fills them in from the rows file.
                                    R("Cliente") = 0
                                    R("Disponibile") = 1                             'modificato il 12/10/2005
                                    R("CategoriaArticolo1") = 0
                                    R("QtaVendita") = 0
                                    R("QtaOmaggio") = 0
                                    lDs.Tables("CampagneOmaggiTeste").Rows.Add(R)
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Campagne Omaggi Teste. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("CampagneOmaggiTeste").Rows.Count - 1
                ' OmaggiPopolati turns true only when at least one head was read.
                OmaggiPopolati = True
                PopolaTabella(lDs.Tables("CampagneOmaggiTeste").Rows(I), "CampagneOmaggiTeste", "CampagnaOmaggio = '" & Convert.ToString(lDs.Tables("CampagneOmaggiTeste").Rows(I).Item("CampagnaOmaggio")) & "'", I + 1)
            Next
            lDs.Tables.Remove("CampagneOmaggiTeste")

        End If
#End Region

#Region "CampagneOmaggiRighe"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "Campagne Omaggi Righe"
        Application.DoEvents()

        NumDistinta = 0
        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.CampagneOmaggiRighe))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM CampagneOmaggiRighe WHERE 0=1"
            FillDataSet(lDs, v, "CampagneOmaggiRighe")
            lDs.Tables("CampagneOmaggiRighe").Columns.Add("TipoElaborazione", GetType(System.Int16))

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        ' Gift rows are not checked against TipoRecord; any non-empty line of up
                        ' to 62 characters is accepted.
                        If Riga.Length > 0 And Riga.Length <= 62 Then          'modificato 09/02/2009
                            Riga = Riga.PadRight(62, " "c)               'modificato il 30/01/2009
                            ' Two lookups by the same campaign code give the head key and the
                            ' campaign type. A line whose code has no head gets blanks from both
                            ' and is ignored.
                            CampagnaOmaggio = ChkNull(EseguiSQL("SELECT CampagnaOmaggiTesta FROM CampagneOmaggiTeste WHERE CampagnaOmaggio = '" & Replace(Riga.Substring(2, 6).Trim, "'", "''") & "'", True), "")
                            TipoCampagna = ChkNull(EseguiSQL("SELECT TipoCampagna FROM CampagneOmaggiTeste WHERE CampagnaOmaggio = '" & Replace(Riga.Substring(2, 6).Trim, "'", "''") & "'", True), "")

                            If CampagnaOmaggio <> "" And TipoCampagna <> "" Then

                                '09/02/2009
                                CampagnaOmaggiQtaFC = CInt(Riga.Substring(13, 4).Trim)       'articolo che dà l'omaggio
                                CampagnaOmaggiQtaMI = CInt(Riga.Substring(27, 4).Trim)           'articolo omaggiato
                                Dim QtaVendFC As String = Riga.Substring(31, 15).Trim
                                Dim QtaVendMI As String = Riga.Substring(46, 15).Trim

                                ' The fields at 13 and 27 hold two article codes: the one that
                                ' earns the gift and the one given. When either is non-zero, the
                                ' line becomes up to two rows, one per non-zero article, with
                                ' consecutive numbers and the FC or MI row type. When both are
                                ' zero, the line only updates its head.
                                If CampagnaOmaggiQtaFC <> 0 Or CampagnaOmaggiQtaMI <> 0 Then

                                    '13/05/2009 - sdoppiamento delle righe a base dell'articolo che deve dare i premi
                                    If CampagnaOmaggiQtaFC <> 0 Then
                                        NumDistinta += 1

                                        R = lDs.Tables("CampagneOmaggiRighe").NewRow

                                        R("TipoElaborazione") = "1"
                                        R("CampagnaOmaggiTesta") = CLng(CampagnaOmaggio)
                                        R("CampagnaOmaggiRiga") = NumDistinta
                                        R("Annullato") = ConvBool(Riga.Substring(1, 1).Trim)
                                        R("Cliente") = Riga.Substring(8, 5).Trim
                                        R("Articolo") = Riga.Substring(13, 4).Trim
                                        R("Progressivo") = Riga.Substring(20, 7).Trim
                                        ' Quantities are 15 digits in thousandths: 000000000006000
                                        ' gives 6.
                                        R("Quantita") = CInt(QtaVendFC) / 1000
                                        R("TipoRiga") = gCausaleRiga(CausaleRiga.FC).TipoRiga
                                        lDs.Tables("CampagneOmaggiRighe").Rows.Add(R)

                                    End If

                                    '13/05/2009 - sdoppiamento delle righe a base dell'articolo che viene omaggiato
                                    If CampagnaOmaggiQtaMI <> 0 Then
                                        NumDistinta += 1

                                        R = lDs.Tables("CampagneOmaggiRighe").NewRow

                                        R("TipoElaborazione") = "1"
                                        R("CampagnaOmaggiTesta") = CLng(CampagnaOmaggio)
                                        R("CampagnaOmaggiRiga") = NumDistinta
                                        R("Annullato") = ConvBool(Riga.Substring(1, 1).Trim)
                                        R("Cliente") = Riga.Substring(8, 5).Trim
                                        R("Articolo") = Riga.Substring(27, 4).Trim
                                        R("Progressivo") = Riga.Substring(20, 7).Trim
                                        R("Quantita") = CInt(QtaVendMI) / 1000
                                        R("TipoRiga") = gCausaleRiga(CausaleRiga.MI).TipoRiga
                                        lDs.Tables("CampagneOmaggiRighe").Rows.Add(R)

                                    End If

                                    ' Every row line also overwrites the head's client with its
                                    ' own, so the last line read for a campaign decides the head's
                                    ' client.
                                    EseguiSQL("UPDATE CampagneOmaggiTeste " & _
                                     "SET Cliente = " & LetteraleNumerico(Riga.Substring(8, 5).Trim) & _
                                     " WHERE CampagnaOmaggio = '" & Replace(Riga.Substring(2, 6).Trim, "'", "''") & "'", True)
                                    ' The category at 17 is copied to the head only when the line
                                    ' has a non-zero sold quantity.
                                    If CInt(QtaVendFC) <> 0 Then
                                        EseguiSQL("UPDATE CampagneOmaggiTeste SET CategoriaArticolo1 = " & LetteraleNumerico(Riga.Substring(17, 3).Trim) & " WHERE CampagnaOmaggio = '" & Replace(Riga.Substring(2, 6).Trim, "'", "''") & "'", True)
                                    End If
                                    ' For type "3" campaigns, the quantities are added up over the
                                    ' lines. Two lines selling 6 and 4, each giving 1, leave the
                                    ' head at QtaVendita 10 and QtaOmaggio 2, starting from the 0
                                    ' set when the heads were built.
                                    If TipoCampagna = "3" Then
                                        EseguiSQL("UPDATE CampagneOmaggiTeste " & _
                                         "SET QtaVendita = QtaVendita + " & Replace(CStr(CInt(QtaVendFC) / 1000), ",", ".") & ", " & _
                                              "QtaOmaggio = QtaOmaggio + " & Replace(CStr(CInt(QtaVendMI) / 1000), ",", ".") & _
                                             " WHERE CampagnaOmaggio = '" & Replace(Riga.Substring(2, 6).Trim, "'", "''") & "'", True)

                                    End If
                                Else
                                    'in caso di riga di "padre" aggiorna il campo Cliente della tabella CampagneOmaggiTeste
                                    EseguiSQL("UPDATE CampagneOmaggiTeste " & _
                                     "SET Cliente = " & LetteraleNumerico(Riga.Substring(8, 5).Trim) & _
                                     ", CategoriaArticolo1 = " & LetteraleNumerico(Riga.Substring(17, 3).Trim) & _
                                     ", QtaVendita = " & Replace(CStr(CInt(QtaVendFC) / 1000), ",", ".") & _
                                     ", QtaOmaggio = " & Replace(CStr(CInt(QtaVendMI) / 1000), ",", ".") & _
                                    " WHERE CampagnaOmaggio = '" & Replace(Riga.Substring(2, 6).Trim, "'", "''") & "'", True)


                                End If
                            End If
                        End If
                    End If

                Catch ex As Exception
                    MessageBox.Show("Importa Campagne Omaggi Righe. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()


            For I = 0 To lDs.Tables("CampagneOmaggiRighe").Rows.Count - 1
                OmaggiPopolati = True
                PopolaTabella(lDs.Tables("CampagneOmaggiRighe").Rows(I), "CampagneOmaggiRighe", "CampagnaOmaggiTesta = " & Convert.ToString(lDs.Tables("CampagneOmaggiRighe").Rows(I).Item("CampagnaOmaggiTesta")) & _
                    " AND CampagnaOmaggiRiga = " & Convert.ToString(lDs.Tables("CampagneOmaggiRighe").Rows(I).Item("CampagnaOmaggiRiga")), I + 1)
            Next
            lDs.Tables.Remove("CampagneOmaggiRighe")

        End If
#End Region

#Region "Vendibilita"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()
        cTabella.Text = "Vendibilita"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.Vendibilita))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM Vendibilita WHERE 0=1"
            FillDataSet(lDs, v, "Vendibilita")
            lDs.Tables("Vendibilita").Columns.Add("TipoElaborazione", GetType(System.Int16))


            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 And Riga.Length <= 24 Then          '3 + 9 + 1 + 5 + 4 + 2        'modificato 09/02/2009
                            Riga = Riga.PadRight(24, " "c)       'modificato il 09/02/2009
                            R = lDs.Tables("Vendibilita").NewRow
                            R("TipoElaborazione") = "1"
                            R("Agente") = Riga.Substring(1, 3).Trim
                            R("Vendibilita") = Riga.Substring(4, 9).Trim
                            R("Annullato") = ConvBool(Riga.Substring(13, 1).Trim)
                            R("Cliente") = Riga.Substring(14, 5).Trim
                            R("Articolo") = Riga.Substring(19, 4).Trim
                            lDs.Tables("Vendibilita").Rows.Add(R)

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Vendibilità. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("Vendibilita").Rows.Count - 1
                ' Rows are handed on with a filter on agent and client only; the article is not
                ' part of the filter.
                PopolaTabella(lDs.Tables("Vendibilita").Rows(I), "Vendibilita", "Agente = " & Convert.ToString(lDs.Tables("Vendibilita").Rows(I).Item("Agente")) & _
                                                                           " AND Cliente = " & Convert.ToString(lDs.Tables("Vendibilita").Rows(I).Item("Cliente")), I + 1)
            Next
            lDs.Tables.Remove("Vendibilita")

        End If
#End Region

#Region "Listini"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "Listini"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.Listini))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM Listini WHERE 0=1"
            FillDataSet(lDs, v, "Listini")
            lDs.Tables("Listini").Columns.Add("TipoElaborazione", GetType(System.Int16))


            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 Then


                            If TipoRecord = "" Then
                                TipoRecord = Riga.Substring(0, 1)
                            Else
                                If TipoRecord <> Riga.Substring(0, 1) Then
                                    Throw New Exception("TIPOLOGIA record errata!")
                                End If
                            End If

                            'memorizza il tipo record corrente
                            If TipoRecord = "2" And Riga.Trim.Length > 2 And Riga.Length <= 76 Then        'modificato 09/02/2009
                                Riga = Riga.PadRight(76, " "c)
                                R = lDs.Tables("Listini").NewRow
                                R("TipoElaborazione") = "1"
                                ' The price list code is 6 characters at 2. It is text, so it is
                                ' quoted in the filter.
                                R("Listino") = Riga.Substring(2, 6).Trim             'come NN0000001 (modificato il 11/01/2005)
                                R("Descrizione") = Riga.Substring(8, 20).Trim                      'modificato il 11/01/2005
                                R("Annullato") = ConvBool(Riga.Substring(1, 1).Trim)
                                R("Articolo") = CInt(Riga.Substring(28, 4).Trim)
                                ' The net price uses CLng: 00000000000150000 / 100000 gives 1.5.
                                R("PrezzoNetto") = CLng(Riga.Substring(32, 17).Trim) / 100000
                                R("PercSconto1") = 0
                                R("CausaleSconto1") = ""
                                R("PercSconto2") = 0
                                R("CausaleSconto2") = ""
                                R("PercSconto3") = 0
                                R("CausaleSconto3") = ""
                                R("DataInizioTesta") = DateSerial(Riga.Substring(57, 4).Trim, Riga.Substring(61, 2).Trim, Riga.Substring(63, 2).Trim)
                                ' A head end date made only of nines means no end, and is stored
                                ' as the fixed far date built by DateSerial below.
                                If Riga.Substring(65, 8).Trim = "99999999" Then
                                    R("DataFineTesta") = DateSerial(2030, 12, 31)
                                Else
                                    R("DataFineTesta") = DateSerial(Riga.Substring(65, 4).Trim, Riga.Substring(69, 2).Trim, Riga.Substring(71, 2).Trim)
                                End If
                                ' The row's own start date is at 49, ahead of the head's start and
                                ' end dates at 57 and 65.
                                R("DataInizioRiga") = DateSerial(Riga.Substring(49, 4).Trim, Riga.Substring(53, 2).Trim, Riga.Substring(55, 2).Trim)
                                R("ListinoVincolante") = ConvBool(Riga.Substring(73, 1).Trim)
                                R("FlagPrezzoNetto") = ConvBool(Riga.Substring(74, 1).Trim)
                                lDs.Tables("Listini").Rows.Add(R)

                            End If

                        End If
                    End If
                Catch ex As SqlCeException
                    MessageBox.Show("Importa Listini. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                Catch ex As Exception
                    MessageBox.Show("Importa Listini. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("Listini").Rows.Count - 1
                PopolaTabella(lDs.Tables("Listini").Rows(I), "Listini", "Listino = '" & Convert.ToString(lDs.Tables("Listini").Rows(I).Item("Listino")) & "' AND Articolo = " & Convert.ToString(lDs.Tables("Listini").Rows(I).Item("Articolo")), I + 1)
            Next
            lDs.Tables.Remove("Listini")

        End If
#End Region

#Region "Assortimenti"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "Assortimenti"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.Assortimenti))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM Assortimenti WHERE 0=1"
            FillDataSet(lDs, v, "Assortimenti")
            lDs.Tables("Assortimenti").Columns.Add("TipoElaborazione", GetType(System.Int16))

            ' Assortimenti rows are inserted directly, one INSERT per line, and never pass through
            ' lDs or PopolaTabella.
            sQuery = "INSERT INTO Assortimenti (Agente, Assortimento, Annullato, Cliente, " & _
                     "Articolo, Codice, Barcode, Descrizione, QtaProposta, QtaAcquistato, QtaUltimo, " & _
                     "CausaleSconto1, CausaleSconto2, CausaleSconto3, PercSconto1, PercSconto2, PercSconto3, " & _
                     "PercScontoFineAnno) "


            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    ' sb is emptied before the null check, so a skipped line leaves nothing behind
                    ' for the next one.
                    If sb.Length > 0 Then sb.Remove(0, sb.Length)
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 And Riga.Length <= 124 Then     '9 + 5 + 4 + 15 + 15 + 30 + 5 + 5 + 5 + 2 dopo la fisica         'modificato 09/02/2009
                            Riga = Riga.PadRight(124, " "c)

                            sb.Append(" VALUES (")
                            ' The agent is read from 11, after the 9-character assortment code at
                            ' 1; position 10 is not read.
                            sb.Append(CShort(Riga.Substring(11, 3).Trim) & ", ")
                            sb.Append(CInt(Riga.Substring(1, 9).Trim) & ", ")
                            ' Annullato is always 0, Barcode and the three causals are empty, and
                            ' the second and third discounts are 0.
                            sb.Append("0,")
                            sb.Append(CInt(Riga.Substring(14, 5).Trim) & ", ")
                            sb.Append(CInt(Riga.Substring(19, 4).Trim) & ", ")
                            sb.Append("'" + Replace(Riga.Substring(23, 15).Trim, "'", "''") & "', ")
                            sb.Append("'', ")
                            sb.Append("'" + Replace(Riga.Substring(38, 30).Trim, "'", "''") & "', ")
                            sb.Append(Replace((CInt(Riga.Substring(68, 15).Trim) / 1000).ToString, ",", ".") & ", ")
                            sb.Append(Replace((CInt(Riga.Substring(83, 15).Trim) / 1000).ToString, ",", ".") & ", ")
                            sb.Append(Replace((CInt(Riga.Substring(98, 15).Trim) / 1000).ToString, ",", ".") & ", ")
                            sb.Append("'', ")
                            sb.Append("'', ")
                            sb.Append("'', ")
                            ' PercSconto1 comes from 113 and PercScontoFineAnno from 118, both 5
                            ' digits in hundredths: 00250 gives 2.5.
                            sb.Append(Replace((CInt(Riga.Substring(113, 5).Trim) / 100).ToString, ",", ".") & ", ")
                            sb.Append("0, ")
                            sb.Append("0, ")
                            sb.Append(Replace((CInt(Riga.Substring(118, 5).Trim) / 100).ToString, ",", "."))

                            sb.Append(")")
                            Cmd.Connection = gConn
                            Cmd.CommandText = sQuery & sb.ToString

                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                MessageBox.Show(ex.Message)
                            End Try

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Assortimenti. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            ' Set whenever the file exists; this adds the -98 pseudo category at the end.
            MatricePopolata = True

        End If
#End Region

#Region "Frequenti"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "Frequenti"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.Frequenti))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM Frequenti WHERE 0=1"
            FillDataSet(lDs, v, "Frequenti")
            lDs.Tables("Frequenti").Columns.Add("TipoElaborazione", GetType(System.Int16))

            ' Same layout as Assortimenti plus DataUltimo, the 8 characters at 123, which are
            ' written as a quoted string rather than a date literal.
            sQuery = "INSERT INTO frequenti (Agente, Frequente, Annullato, Cliente, " & _
                     "Articolo, Codice, Barcode, Descrizione, QtaProposta, QtaAcquistato, QtaUltimo, " & _
                     "CausaleSconto1, CausaleSconto2, CausaleSconto3, PercSconto1, PercSconto2, PercSconto3, " & _
                     "PercScontoFineAnno, DataUltimo) "

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If sb.Length > 0 Then sb.Remove(0, sb.Length)
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 And Riga.Length <= 132 Then          '9 + 5 + 4 + 15 + 15 + 30 + 5 + 5 + 5 + 8 dopo la fisica           'modificato 09/02/2009
                            Riga = Riga.PadRight(132, " "c)

                            sb.Append(" VALUES (")
                            sb.Append(CShort(Riga.Substring(11, 3).Trim) & ", ")
                            sb.Append(CInt(Riga.Substring(1, 9).Trim) & ", ")
                            sb.Append("0,")
                            sb.Append(CInt(Riga.Substring(14, 5).Trim) & ", ")
                            sb.Append(CInt(Riga.Substring(19, 4).Trim) & ", ")
                            sb.Append("'" + Replace(Riga.Substring(23, 15).Trim, "'", "''") & "', ")
                            sb.Append("'', ")
                            sb.Append("'" + Replace(Riga.Substring(38, 30).Trim, "'", "''") & "', ")
                            sb.Append(Replace((CInt(Riga.Substring(68, 15).Trim) / 1000).ToString, ",", ".") & ", ")
                            sb.Append(Replace((CInt(Riga.Substring(83, 15).Trim) / 1000).ToString, ",", ".") & ", ")
                            sb.Append(Replace((CInt(Riga.Substring(98, 15).Trim) / 1000).ToString, ",", ".") & ", ")
                            sb.Append("'', ")
                            sb.Append("'', ")
                            sb.Append("'', ")
                            sb.Append(Replace((CInt(Riga.Substring(113, 5).Trim) / 100).ToString, ",", ".") & ", ")
                            sb.Append("0, ")
                            sb.Append("0, ")
                            sb.Append(Replace((CInt(Riga.Substring(118, 5).Trim) / 100).ToString, ",", ".") & ", ")
                            sb.Append("'" + Replace(Riga.Substring(123, 8).Trim, "'", "''") & "'")

                            sb.Append(")")
                            Cmd.Connection = gConn
                            Cmd.CommandText = sQuery & sb.ToString

                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                MessageBox.Show(ex.Message)
                            End Try

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Assortimenti. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            ' Set whenever the file exists; this adds the -99 pseudo category at the end.
            FrequentiPopolati = True

        End If
#End Region

#Region "Sospesi"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "Sospesi"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.Sospesi))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM Sospesi WHERE 0=1"
            FillDataSet(lDs, v, "Sospesi")
            lDs.Tables("Sospesi").Columns.Add("TipoElaborazione", GetType(System.Int16))

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 And Riga.Length <= 84 Then          '(modificato il 07/05/2008 11/06/2008)         'modificato 09/02/2009
                            Riga = Riga.PadRight(84, " "c)
                            R = lDs.Tables("Sospesi").NewRow
                            R("TipoElaborazione") = "1"
                            R("Sospeso") = CStr(Riga.Substring(1, 15).Trim)
                            R("Annullato") = ConvBool(Riga.Substring(16, 1).Trim)
                            R("Agente") = Riga.Substring(17, 3).Trim
                            R("Cliente") = Riga.Substring(20, 5).Trim
                            R("TipoDocumento") = Riga.Substring(25, 2).Trim
                            R("AnnoDocumento") = Riga.Substring(27, 4).Trim
                            R("NumeratoreDocumento") = Riga.Substring(31, 2).Trim
                            ' Val returns 0 for a blank document number instead of throwing.
                            R("NumeroDocumento") = Val(Riga.Substring(33, 7).Trim)
                            ' The document date is at 40, as yyyymmdd.
                            R("DataDocumento") = DateSerial(Riga.Substring(40, 4).Trim, Riga.Substring(44, 2).Trim, Riga.Substring(46, 2).Trim)
                            R("TipoScaduto") = Riga.Substring(48, 1).Trim
                            ' The amount is 15 digits in hundredths, read with CLng:
                            ' 000000000012345 gives 123.45.
                            R("Importo") = CLng(Riga.Substring(49, 15).Trim) / 100
                            ' A blank reference client becomes 0 rather than an empty value.
                            If Riga.Substring(64, 15).Trim = "" Then
                                R("ClienteRiferimento") = 0
                            Else
                                R("ClienteRiferimento") = Riga.Substring(64, 15).Trim
                            End If
                            R("SiglaDocumento") = Riga.Substring(80, 2).Trim
                            R("Divisore") = Riga.Substring(82, 1).Trim
                            lDs.Tables("Sospesi").Rows.Add(R)

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Sospesi. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("Sospesi").Rows.Count - 1
                ' Each row is handed on with a filter on the agent alone.
                PopolaTabella(lDs.Tables("Sospesi").Rows(I), "Sospesi", "Agente = " & Convert.ToString(lDs.Tables("Sospesi").Rows(I).Item("Agente")), I + 1)
            Next
            lDs.Tables.Remove("Sospesi")

        End If
#End Region

#Region "CausaliMancataVisita"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "Causali Mancata Visita"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.CausaliMV))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM CausaliMancataVisita WHERE 0=1"
            FillDataSet(lDs, v, "CausaliMancataVisita")
            lDs.Tables("CausaliMancataVisita").Columns.Add("TipoElaborazione", GetType(System.Int16))


            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 And Riga.Length <= 70 Then          'modificato 09/02/2005      'modificato 09/02/2009
                            Riga = Riga.PadRight(70, " "c)       'modificato il 09/02/2009

                            R = lDs.Tables("CausaliMancataVisita").NewRow
                            R("TipoElaborazione") = "1"
                            R("CausaleMancataVisita") = Riga.Substring(1, 2).Trim
                            R("Annullato") = ConvBool(Riga.Substring(3, 1).Trim)
                            R("Codice") = Riga.Substring(4, 15).Trim
                            R("Descrizione") = Riga.Substring(19, 50).Trim
                            lDs.Tables("CausaliMancataVisita").Rows.Add(R)

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Causali Mancata Visita. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("CausaliMancataVisita").Rows.Count - 1
                PopolaTabella(lDs.Tables("CausaliMancataVisita").Rows(I), "CausaliMancataVisita", "CausaleMancataVisita = " & _
                    Convert.ToString(lDs.Tables("CausaliMancataVisita").Rows(I).Item("CausaleMancataVisita")), I + 1)
            Next
            lDs.Tables.Remove("CausaliMancataVisita")

        End If
#End Region

#Region "Pagamenti"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "Pagamenti"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.Pagamenti))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM Pagamenti WHERE 0=1"
            FillDataSet(lDs, v, "Pagamenti")
            lDs.Tables("Pagamenti").Columns.Add("TipoElaborazione", GetType(System.Int16))


            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 And Riga.Length <= 58 Then               'modificato 09/02/2009
                            Riga = Riga.PadRight(58, " "c)       'modificato il 09/02/2009
                            R = lDs.Tables("Pagamenti").NewRow
                            R("TipoElaborazione") = "1"
                            R("Annullato") = ConvBool(Riga.Substring(1, 1).Trim)
                            R("Codice") = Riga.Substring(2, 3).Trim
                            R("Descrizione") = Riga.Substring(5, 50).Trim
                            ' A blank instalment type defaults to "05".
                            If Riga.Substring(55, 2).Trim = "" Then
                                R("TipoRata") = "05"
                            Else
                                R("TipoRata") = Riga.Substring(55, 2).Trim
                            End If
                            lDs.Tables("Pagamenti").Rows.Add(R)

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Pagamenti. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("Pagamenti").Rows.Count - 1
                ' Payment codes are text and are quoted in the filter.
                PopolaTabella(lDs.Tables("Pagamenti").Rows(I), "Pagamenti", "Codice = '" & _
                    Convert.ToString(lDs.Tables("Pagamenti").Rows(I).Item("Codice")) & "'", I + 1)
            Next
            lDs.Tables.Remove("Pagamenti")

        End If
#End Region

#Region "Consegna Conto Terzi"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "Consegna Conto Terzi"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.ConsegnaCT))

        If File.Exists(FileRecord) Then

            v = "SELECT * FROM ConsegnaCT WHERE 0=1"
            FillDataSet(lDs, v, "ConsegnaCT")
            lDs.Tables("ConsegnaCT").Columns.Add("TipoElaborazione", GetType(System.Int16))

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 And Riga.Length <= 158 Then           '5 + 50 + 50 +50 + 1 dopo la fisica                'modificato 09/02/2009
                            Riga = Riga.PadRight(158, " "c)       'modificato il 09/02/2009

                            R = lDs.Tables("ConsegnaCT").NewRow
                            R("TipoElaborazione") = "1"
                            R("Cliente") = Riga.Substring(2, 5).Trim
                            R("Annullato") = ConvBool(Riga.Substring(1, 1).Trim)
                            R("RigaI") = Riga.Substring(7, 50).Trim
                            R("RigaII") = Riga.Substring(57, 50).Trim
                            R("RigaIII") = Riga.Substring(107, 50).Trim
                            ' StringaOCR is the single character at 157, the last of the 158.
                            R("StringaOCR") = Riga.Substring(157, 1).Trim
                            lDs.Tables("ConsegnaCT").Rows.Add(R)

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa ConsegnaCT. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("ConsegnaCT").Rows.Count - 1
                PopolaTabella(lDs.Tables("ConsegnaCT").Rows(I), "ConsegnaCT", "Cliente = " & _
                    Convert.ToString(lDs.Tables("ConsegnaCT").Rows(I).Item("Cliente")), I + 1)
            Next
            lDs.Tables.Remove("ConsegnaCT")

        End If
#End Region

#Region "Giri"
        '
        '---------------------------------------------------------------------------------------
        PremiTasto()

        cTabella.Text = "Giri"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.Giri))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM Giri WHERE 0=1"
            FillDataSet(lDs, v, "Giri")
            lDs.Tables("Giri").Columns.Add("TipoElaborazione", GetType(System.Int16))

            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 And Riga.Length <= 32 Then   '(modificato il 07/05/2008)      'modificato 09/02/2009
                            Riga = Riga.PadRight(32, " "c)       'modificato il 09/02/2009

                            R = lDs.Tables("Giri").NewRow
                            R("TipoElaborazione") = "1"
                            R("Giro") = Riga.Substring(1, 10).Trim
                            R("Annullato") = ConvBool(Riga.Substring(11, 1).Trim)
                            ' A round line carries a date at 12, the agent at 20, the client at
                            ' 23, the visited flag at 28 and the missed-visit cause at 29; every
                            ' imported row starts with InHost false.
                            R("Giorno") = DateSerial(Riga.Substring(12, 4).Trim, Riga.Substring(16, 2).Trim, Riga.Substring(18, 2).Trim)
                            R("Agente") = Riga.Substring(20, 3).Trim
                            R("Cliente") = Riga.Substring(23, 5).Trim
                            R("Visitato") = ConvBool(Riga.Substring(28, 1).Trim)
                            R("CausaleMancataVisita") = Riga.Substring(29, 2).Trim
                            R("InHost") = False
                            lDs.Tables("Giri").Rows.Add(R)

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Giri. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("Giri").Rows.Count - 1
                PopolaTabella(lDs.Tables("Giri").Rows(I), "Giri", "Agente = " & Convert.ToString(lDs.Tables("Giri").Rows(I).Item("Agente")) & _
                    " AND Cliente = " & Convert.ToString(lDs.Tables("Giri").Rows(I).Item("Cliente")), I + 1)
            Next

            lDs.Tables.Remove("Giri")

        End If
#End Region

#Region "Causali Movimenti Merce"
        '
        '---------------------------------------------------------------------------------------
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        cTabella.Text = "Causali Movimenti Merce"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.CausaliMM))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM CausaliMM WHERE 0=1"
            FillDataSet(lDs, v, "CausaliMM")
            lDs.Tables("CausaliMM").Columns.Add("TipoElaborazione", GetType(System.Int16))


            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then
                        If Riga.Length > 0 And Riga.Length <= 72 Then               'modificato 09/02/2009
                            Riga = Riga.PadRight(72, " "c)

                            R = lDs.Tables("CausaliMM").NewRow
                            R("TipoElaborazione") = "1"
                            R("CausaleMM") = Riga.Substring(1, 2).Trim
                            R("Annullato") = ConvBool(Riga.Substring(3, 1).Trim)
                            R("Codice") = Riga.Substring(4, 15).Trim
                            R("Descrizione") = Riga.Substring(19, 50).Trim
                            ' Segno is kept as the single character at 69, exactly as it appears
                            ' in the file.
                            R("Segno") = Riga.Substring(69, 1).Trim
                            R("RichiediAgente") = ConvBool(Riga.Substring(70, 1).Trim) 'inserito 02/01/2006
                            lDs.Tables("CausaliMM").Rows.Add(R)

                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Importa Causali Movimenti Merce. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("CausaliMM").Rows.Count - 1
                PopolaTabella(lDs.Tables("CausaliMM").Rows(I), "CausaliMM", "CausaleMM = " & _
                    Convert.ToString(lDs.Tables("CausaliMM").Rows(I).Item("CausaleMM")), I + 1)
            Next
            lDs.Tables.Remove("CausaliMM")

        End If
#End Region

#Region "Sconti"
        '
        '---------------------------------------------------------------------------------------
        PremiTasto()

        cTabella.Text = "Sconti"
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)
        Application.DoEvents()

        ' Sconti, like Barcodes, DettaglioFrequenti and CodiciIva, takes its layout from
        ' TabelleDB.xml.
        ImportaTabella(FileImport(idxFI.Sconti), "Sconti")

#End Region

#Region "DettaglioFrequenti"
        '
        '---------------------------------------------------------------------------------------
        PremiTasto()

        cTabella.Text = "Dettaglio Frequenti"
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)
        Application.DoEvents()

        ImportaTabella(FileImport(idxFI.DettaglioFrequenti), "DettaglioFrequenti")

#End Region

#Region "CodiceIva"
        '
        '---------------------------------------------------------------------------------------
        PremiTasto()

        cTabella.Text = "Codici IVA"
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)
        Application.DoEvents()

        ImportaTabella(FileImport(idxFI.CodiciIva), "CodiciIva")

#End Region

        'CONSEGNATARI
        '
        '---------------------------------------------------------------------------------------
        PremiTasto()

        cTabella.Text = "Consegnatari"
        Application.DoEvents()

        FileRecord = Path.Combine(gImportPath, FileImport(idxFI.Consegnatari))

        If File.Exists(FileRecord) Then
            v = "SELECT * FROM Consegnatari WHERE 0=1"
            FillDataSet(lDs, v, "Consegnatari")
            lDs.Tables("Consegnatari").Columns.Add("TipoElaborazione", GetType(System.Int16))


            'apre il file e prende la prima riga di collegamento
            Riga = "" : NFile = 0
            Dim TR As New StreamReader(FileRecord, ENCDos)
            While TR.Peek > 0

                NFile += 1
                Riga = TR.ReadLine()
                Try
                    If Not IsNothing(Riga) Then

                        ' Lines of up to 26 characters are accepted and then padded to 70, so the
                        ' 20-character description at 6 can always be cut.
                        If Riga.Length > 0 And Riga.Length <= 26 Then
                            Riga = Riga.PadRight(70, " "c)

                            R = lDs.Tables("Consegnatari").NewRow
                            R("TipoElaborazione") = "1"
                            R("Consegnatario") = Riga.Substring(1, 2).Trim
                            R("Annullato") = ConvBool(Riga.Substring(3, 1).Trim)
                            R("Codice") = Riga.Substring(4, 2).Trim
                            R("Descrizione") = Riga.Substring(6, 20).Trim
                            lDs.Tables("Consegnatari").Rows.Add(R)

                        End If
                    End If

                Catch ex As Exception
                    MessageBox.Show("Importa Consegnatari N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            For I = 0 To lDs.Tables("Consegnatari").Rows.Count - 1
                PopolaTabella(lDs.Tables("Consegnatari").Rows(I), "Consegnatari", "Consegnatario = " & _
                    Convert.ToString(lDs.Tables("Consegnatari").Rows(I).Item("Consegnatario")), I + 1)
            Next
            lDs.Tables.Remove("Consegnatari")

        End If
        '
        '---------------------------------------------------------------------------------------
        'fine importazione update dei tempi
        '
        '-------------------------------------------------------------------------------------------
#Region "Calcola Campagne Omaggi"
        '
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()
        ' The finish time is added on a new line under the start time written at the Agenti
        ' section.
        bTempo.Text += vbCrLf & Now

        ' Campaign stock is recalculated only for management types T and E. gTipoGestione holds
        ' the value set by the last agent line, or the earlier value if no agent file was read.
        If gTipoGestione = "T" Or gTipoGestione = "E" Then
            'corregge tutti gli errori possibili di storicizzazione (23/02/2005 modificato segnaposto e funzione)
            cTabella.Text = "Calcola disp. Campagne Omaggi"
            Application.DoEvents()
            GiacenzaCampagneOmaggi(-1)
        End If
        '
        'fine correzione delle campagne omaggio

        '
        '---------------------------------------------------------------------------------------

#End Region

        ' The last progress step: 25 of 25 gives 100.
        PercentualeValore += 1
        PB.Value = CInt((PercentualeValore / Percentuale) * 100)

        Application.DoEvents()
        PremiTasto()

        '_-------------------------------------------------------------------------
        '
        'VERIFICO
        '
        'categoria -99 - FREQUENTI CLIENTE
        If FrequentiPopolati Then
            ' Negative pseudo categories are added to CategorieArticolo1 after all real data, one
            ' for each kind of data imported: -99 frequent items, -98 assortment or loaned goods,
            ' -97 gift campaigns, -96 discount campaigns, -95 all articles. The same number is
            ' also written, as text, into Codice.
            v = "INSERT INTO CategorieArticolo1 (CategoriaArticolo1, Annullato, Codice, Descrizione) VALUES (" & -99 & ", 0, '" & -99 & "', '*** FREQUENTI CLIENTE')"
            EseguiSQL(v, True)
        End If

        If MatricePopolata Then
            'categoria -98 - BENI IN COMODATO o ASSORTIMENTO CLIENTE
            'modificata il 07/02/2004
            If gTerminaleComodato Then
                ' Which description -98 gets depends on gTerminaleComodato.
                v = "INSERT INTO CategorieArticolo1 (CategoriaArticolo1, Annullato, Codice, Descrizione) VALUES (" & -98 & ", 0, '" & -98 & "', '*** BENI IN COMODATO')"
            Else
                v = "INSERT INTO CategorieArticolo1 (CategoriaArticolo1, Annullato, Codice, Descrizione) VALUES (" & -98 & ", 0, '" & -98 & "', '*** ASSORTIMENTO CLIENTE')"
            End If
            EseguiSQL(v, True)
        End If

        If OmaggiPopolati Then
            v = "INSERT INTO CategorieArticolo1 (CategoriaArticolo1, Annullato, Codice, Descrizione) VALUES (" & -97 & ", 0, '" & -97 & "', '*** CAMPAGNE PROMOZIONALI OMAGGI')"
            EseguiSQL(v, True)
        End If

        If Magic_Box Then
            v = "INSERT INTO CategorieArticolo1 (CategoriaArticolo1, Annullato, Codice, Descrizione) VALUES (" & -96 & ", 0, '" & -96 & "', '*** CAMPAGNE PROMOZIONALI SCONTI')"
            EseguiSQL(v, True)
        End If

        If ListinoPopolato Then         'modificato il 08/08/2006
            v = "INSERT INTO CategorieArticolo1 (CategoriaArticolo1, Annullato, Codice, Descrizione) VALUES (" & -95 & ", 0, '" & -95 & "', '*** TUTTI GLI ARTICOLI')"
            EseguiSQL(v, True)
        End If

        '
        'FINE VERIFICO
        '
        '_------------------------------------------------------------------------


        'cancella i files utili all'importazione
        Try
            ' Deletes the files under all 26 names. File.Delete does not throw for a missing file,
            ' so names whose file was absent, and the head file listed under two indices, pass
            ' through. A failure on one name ends the loop and leaves the later files in place.
            For K = 0 To 25
                File.Delete(Path.Combine(gImportPath, FileImport(K)))
            Next
        Catch ex As IOException
            MessageBox.Show("Importazione. CANCELLA Files. Errore IO: " & ex.Message)
        Catch ex As Exception
            MessageBox.Show("Importazione. CANCELLA Files. Errore: " & ex.Message)
        End Try

        ' The swap: the temp copy's connection is closed so its file can be copied, the live file
        ' is replaced, the temp copy is removed, and a backup is taken before the connection is
        ' reopened.
        CloseDBConnection()
        File.Delete(gDatabaseFile)
        File.Copy(DBFile, gDatabaseFile, True)
        File.Delete(DBFile)             'rimuove il database dalla storage card
        BackupDB()
        OpenDBConnection("")

        Aggiorna_Flags(AggiornaFlags.Inizio_Giorno, False, "", 0, Nothing)
        Aggiorna_Flags(AggiornaFlags.Eseguita_TX, False, "", 0, Nothing)
        ' GetDatiAgente and Ripristina_Numeratori run after OpenDBConnection following the swap,
        ' so they work on the newly imported database; moving them above the swap would put them
        ' on the temp copy's connection.
        GetDatiAgente()
        ' The numbers the device issued, saved in PANUM before the database was recreated, carry on.
        Ripristina_Numeratori()

        If PrezzoMancante Then                                        'modificato il 09/02/2009
            bTempo.Text += vbCrLf + vbCrLf + "ARTICOLI CON PREZZI MANCANTI!"
            MessageBox.Show("ATTENZIONE" & vbCrLf & "Uno o più articoli caricati non hanno il prezzo base.", "CONTROLLO IMPORTAZIONE ARTICOLI", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End If


        ' For management types T and E, the next sales document number saved before the import is
        ' compared with the one the new database gives; the comparison is made only when the saved
        ' value has text after its first two characters.
        If gTipoGestione = "T" Or gTipoGestione = "E" Then
            Dim NumDocOld As String = Backuped_ProxProgVENDITA()
            Dim NumDocNew As String = ProxProgVENDITA(String.Empty)
            ' AndAlso stops Substring(2) from running on a saved value of two characters or fewer.
            If NumDocOld.Length > 2 AndAlso NumDocOld.Substring(2).Trim <> "" Then
                If NumDocOld <> NumDocNew Then
                    MessageBox.Show("Attenzione il numero di documento acquisito dall'importazione non corrisponde al numero precedentemente scaricato." & vbCrLf & "Numero acquisito = " & NumDocNew & vbCrLf & "Vecchio Numero = " & NumDocOld, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                End If
            End If
            formPostIMPORT_ShowDialog()
        End If

        Me.Close()

    End Sub

#Region " IMPORTAZIONI MODIFICATA 01/02/2006 per gestione tramite XML  "
    ''' <summary>
    ''' Generic importer driven by TabelleDB.xml in gPath. The TABELLA whose Nome matches
    ''' NomeTabella (ignoring case), with Trasferimento "C" and a non-empty StringaParser, gives the
    ''' column list from its CAMPO elements marked "S" and the field layout from the parser string
    ''' split on "_". Each line of the file is cut into fields from position 0 and inserted with its
    ''' own INSERT. Nothing is imported when the XML, the table entry, its marked fields or the data
    ''' file is missing.
    ''' </summary>
    Private Sub ImportaTabella(ByVal NomeFile As String, ByVal NomeTabella As String)
        'funzione di importazione dei file per agente in versione standard
        Dim M() As String = Nothing
        ' The command comes from gConn, so the rows go to the database open at the time of the
        ' call; during Elabora that is the temp copy.
        Dim Cmd As SqlCeCommand = gConn.CreateCommand
        Cmd.CommandType = CommandType.Text

        Dim lCampi As New List(Of XElement)

        Dim lSp As String = ""
        Dim lRiga As String = ""
        Dim v As String

        Dim Posiz, LenCampo, i As Integer
        Dim pRecord As Boolean

        Dim SB As New System.Text.StringBuilder(2000)

        'valuta il tipo campo alfanumerico 'A' il numerico 'N' o il logico 'B'
        Dim cValore As String   'valore quando legge il record del file

        lRiga = ""
        cValore = ""

        Posiz = 0
        LenCampo = 0
        i = 0

        ' pRecord marks the first item of a list, which decides whether a comma goes in front of
        ' the next one; it serves both the column list and each VALUES list.
        pRecord = True                           'record di testata da determinare la strnga del tipo record della tabella
        '------------------------------------------------------------------------

        Dim cMIX As New System.Text.StringBuilder(2000)

        'Query Insert del tipo
        'INSERT INTO Tabella(campo1,...,campo999)

        cMIX.Append("INSERT INTO ")
        cMIX.Append(NomeTabella)
        cMIX.Append("(")


        'alla fine compone in unica soluzione lo script da eseguire
        'INSERT INTO Tabella (campo1, campo2,... campo n) VALUES(valore1, valore2...)


#Region "recupera la definizione della tabella"

        'apre il file xml e prende la definizione della tabella
        Dim IDfile As String = System.IO.Path.Combine(gPath, "TabelleDB.xml")

        ' Without TabelleDB.xml nothing is imported for this table, and no message is shown.
        If System.IO.File.Exists(IDfile) Then

            Dim XDT As XDocument = XDocument.Load(IDfile)

            ' Every matching TABELLA adds its columns, in document order; the text of each CAMPO
            ' element is taken as the column name.
            For Each XET As XElement In XDT.Descendants("TABELLA")

                If XET.Attribute("Nome").Value.ToLower = NomeTabella.ToLower Then
                    If XET.Attribute("Trasferimento").Value = "C" Then
                        ' A string comparison: true for any non-empty parser string.
                        If XET.Attribute("StringaParser").Value > "" Then
                            lSp = XET.Attribute("StringaParser").Value

                            ' Each token describes one field, in the order the fields appear on
                            ' the line. The number of tokens must equal the number of CAMPO
                            ' elements marked S, or the INSERT gets a value list of the wrong
                            ' length.
                            M = lSp.Split("_"c)

                            pRecord = True

                            For Each CP As XElement In XET.Descendants("CAMPO")
                                If CP.Attribute("Trasferimento").Value = "S" Then
                                    If Not pRecord Then
                                        cMIX.Append(", ")
                                    End If
                                    lCampi.Add(CP)

                                    cMIX.Append(CP.Value)
                                    pRecord = False

                                End If
                            Next

                        End If
                    End If
                End If
            Next

            cMIX.Append(") ")

            ' M is filled only when a matching table with marked fields was found, so this check
            ' also keeps the loop from running with M still Nothing.
            If lCampi.Count > 0 Then

                Dim FileRecord As String = System.IO.Path.Combine(gImportPath, NomeFile)

                'apre solo e soltato i file richiesti
                If System.IO.File.Exists(FileRecord) Then

                    Try

                        ' Windows-1252, like the files read in Elabora.
                        Using TR As New System.IO.StreamReader(FileRecord, System.Text.Encoding.GetEncoding(1252))

                            If Not TR.EndOfStream Then

                                While Not TR.EndOfStream
                                    lRiga = TR.ReadLine
                                    ' The first blank line ends the import of this file; any lines
                                    ' after it are not read.
                                    If lRiga.Trim = "" Then Exit While

                                    ' Fields start at column 0. Unlike the hand-written sections,
                                    ' the first token must therefore also cover the record-type
                                    ' character.
                                    Posiz = 0
                                    i = 1

                                    'valore campo
                                    SB.Remove(0, SB.Length)
                                    SB.Append("VALUES ")
                                    SB.Append("(")

                                    pRecord = True

                                    For Each s As String In M

                                        If Not pRecord Then SB.Append(", ")

                                        ' Token layout: two digits of width, one type letter, then
                                        ' digits specific to the type. For N, digits 3-4 give the
                                        ' integer length and 5-6 the decimals: "07N0502" applied
                                        ' to "0012345" reads "00123" and "45" and writes 123.45.
                                        ' With decimals "00", the whole field is the number, and a
                                        ' blank field writes 0.
                                        LenCampo = CInt(s.Substring(0, 2))
                                        cValore = s.Substring(2, 1)                             'previsto solo per valori di campo A/N/B

                                        Select Case cValore
                                            Case "A"
                                                ' Text fields keep their padding; only single quotes
                                                ' are doubled.
                                                SB.Append("'" + lRiga.Substring(Posiz, LenCampo).Replace("'", "''") + "'")
                                            Case "N"
                                                If s.Substring(5, 2) = "00" Then                  'se i decimali sono 00 non aggiunge i decimali
                                                    If lRiga.Substring(Posiz, LenCampo).Trim = "" Then SB.Append("0") Else SB.Append(LetteraleNumerico(lRiga.Substring(Posiz, LenCampo)))
                                                Else
                                                    SB.Append(LetteraleNumerico(lRiga.Substring(Posiz, Convert.ToInt32(s.Substring(3, 2))) & _
                                                              "." & _
                                                              lRiga.Substring(Posiz + Convert.ToInt32(s.Substring(3, 2)), Convert.ToInt32(s.Substring(5, 2)))))       'separatore decimali 
                                                End If

                                            Case "B", "L"                             '07/09/2004
                                                ' Boolean and logical fields read a single
                                                ' character, but Posiz still moves on by the token's
                                                ' full width.
                                                SB.Append(LetteraleNumerico(lRiga.Substring(Posiz, 1)))
                                            Case "T"
                                                ' Times are four digits, hhmm, written as an ODBC
                                                ' time literal with zero seconds: 0930 becomes
                                                ' {t'09:30:00'}.
                                                SB.Append("{t'" & lRiga.Substring(Posiz, 2).Replace("'", "''") & ":" & lRiga.Substring(Posiz + 2, 2).Replace("'", "''") & ":00'}")
                                            Case "D"
                                                ' Only the AMG4 date format is written, as
                                                ' {d'yyyy/mm/dd'} from an 8-digit yyyymmdd field.
                                                ' Any other D format, or any type letter not listed
                                                ' here, adds nothing for that field.
                                                If s.Substring(3, 4) = "AMG4" Then
                                                    SB.Append("{d'" & lRiga.Substring(Posiz, 4).Replace("'", "''") & "/" & lRiga.Substring(Posiz + 4, 2).Replace("'", "''") & "/" & lRiga.Substring(Posiz + 6, 2).Replace("'", "''") & "'}")
                                                End If

                                        End Select

                                        pRecord = False
                                        i += 1                        'incrementa l'indice aggiuntivo
                                        Posiz += LenCampo             'incrementa la posizione

                                    Next s

                                    SB.Append(")")

                                    Cmd.CommandText = cMIX.ToString & SB.ToString
                                    ' Each line is a separate INSERT. The handler sits outside the
                                    ' loop, so any exception ends the import of the rest of the
                                    ' file; for database errors, the text of the failing line is
                                    ' shown.
                                    Cmd.ExecuteNonQuery()

                                End While

                                TR.Close()

                            End If

                        End Using

                    Catch ex As SqlCeException
                        v = "PopolaTabella '" & NomeTabella & "'" & vbCrLf
                        v = v & "Riga: " & lRiga & vbCrLf
                        v = v & "ERRORE: " & ex.Message
                        MessageBox.Show(v)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try

                End If

            End If
        End If

#End Region

        Cmd.Dispose()

    End Sub

    ''' <summary>
    ''' Turns fixed-width numeric text into an SQL literal in invariant form. Surrounding blanks and
    ''' leading zeros go, a sign and a dot decimal are accepted, and the decimal scale is kept, so
    ''' "00123.40" becomes "123.40". Blank text is returned unchanged, so callers that may pass
    ''' blanks have to handle them first, as ImportaTabella does. Text with a comma or letters makes
    ''' Decimal.Parse throw.
    ''' </summary>
    Private Shared Function LetteraleNumerico(ByVal Testo As String) As String
        'restituisce il valore numerico del campo in formato SQL
        If Testo.Trim.Length = 0 Then Return Testo
        Return Decimal.Parse(Testo, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
#End Region

    ''' <summary>
    ''' Reapplies saved document numbers after the database swap, from the file PANUM plus the agent
    ''' code in gBackUpPath. Each line holds up to 10 document letters at 2, a year at 12, a
    ''' numerator at 16 and a number at 18. For each letter it looks for the active Numeratori row
    ''' whose TipiDocumento contains that letter; when exactly one matches and its Anno and
    ''' Numeratore equal the line's, Numero is set on every row of that TipoNumerazione. The file is
    ''' then deleted, so the restore runs once.
    ''' </summary>
    Private Sub Ripristina_Numeratori()

        Dim TipoNumerazione As String
        Dim Anno As String
        Dim AnnoDB As String
        Dim Codice As String
        Dim Numeratore As String
        Dim NumeratoreDB As String
        Dim Numero As String
        Dim Tipo As String
        Dim Lettera As String
        Dim lRiga As String
        Dim NFile As Integer
        Dim DVw As DataView
        Dim J, Rows As Integer
        Dim v As String

        Dim FileNumeratori As String = Path.Combine(gBackUpPath, "PANUM." & gCodAgente)
        Dim ENCDos As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)

        If File.Exists(FileNumeratori) Then
            Dim DS As New DataSet
            ' Only rows with Annullato = 0 take part in the matching.
            v = "SELECT * FROM Numeratori WHERE Annullato = 0"
            FillDataSet(DS, v, "Numeratori")
            DVw = New DataView(DS.Tables("Numeratori"))

            'cerca se già esiste il numeratore per il tipo documento

            NFile = 0
            Dim TR As New StreamReader(FileNumeratori, ENCDos)
            While TR.Peek > 0

                NFile += 1
                lRiga = TR.ReadLine()
                Try
                    If Not IsNothing(lRiga) Then
                        If lRiga.Length > 0 Then
                            ' Padding to 25 means a short line still yields all five fields.
                            lRiga = lRiga.PadRight(25)

                            Tipo = lRiga.Substring(1, 1)
                            Codice = lRiga.Substring(2, 10).Trim
                            Anno = lRiga.Substring(12, 4).Trim
                            Numeratore = lRiga.Substring(16, 2).Trim
                            Numero = lRiga.Substring(18, 7).Trim

                            For J = 0 To Codice.Length - 1

                                Lettera = Codice.Substring(J, 1)
                                ' The filter matches any row whose letter list contains the
                                ' letter. PreparaRICERCA is applied to the letter before it is
                                ' placed in the LIKE pattern.
                                DVw.RowFilter = String.Format("TipiDocumento LIKE '%{0}%'", Utility.PreparaRICERCA(Lettera))

                                ' No match, or more than one, leaves the numbering untouched; that
                                ' happens, for example, when a letter appears in two groups.
                                If DVw.Count = 1 Then
                                    TipoNumerazione = Trim(ChkNull(DVw(0).Item("TipoNumerazione"), ""))
                                    AnnoDB = Trim(ChkNull(DVw(0).Item("Anno"), ""))
                                    NumeratoreDB = Trim(ChkNull(DVw(0).Item("Numeratore"), ""))

                                    ' The saved number is applied only while year and numerator
                                    ' still agree, so a numbering that has moved to a new year or
                                    ' numerator keeps the imported value.
                                    If AnnoDB = Anno And NumeratoreDB = Numeratore Then
                                        '
                                        ' QUERY di UPDATE Numeratori
                                        '
                                        v = "UPDATE Numeratori SET Numero = " & LetteraleNumerico(Numero) & " WHERE TipoNumerazione = '" & Replace(TipoNumerazione, "'", "''") & "'"
                                        ' Several letters of the same group repeat the same update
                                        ' with the same number, which leaves the same result.
                                        Rows = Convert.ToInt32(EseguiSQL(v, True))

                                    End If
                                End If
                            Next
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Ripristina Numeraroti. N.Riga: " + NFile.ToString + vbCrLf + "Errore" + ex.Message, "Attenzione")
                End Try

            End While
            TR.Close()

            DVw.Dispose()
            DS.Tables.Remove("Numeratori")
            ' Deleted even when some lines failed; those errors were only shown, line by line.
            File.Delete(FileNumeratori)

        End If

    End Sub

End Class
