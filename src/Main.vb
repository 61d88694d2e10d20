' Holds the shared state of a handheld sales program and the routines that set it up. Main calls
' AttivazioneAmbiente, which picks the storage folder, reads the INI through
' LeggiParametriFileINI, fills the row reasons and flags and may restore the database, then runs
' the splash form until the program ends. Settings, document types, row reasons and the single
' connection gConn live in module fields shared with the forms, so they must be loaded in that
' order. The other routines build SQL text, run commands on gConn, filter DataTables, parse dates,
' check tax codes and manage the database and flags files.
Option Explicit On 

Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Module Main
    ''' <summary>
    ''' One entry of gTipoDocumento per document type. SetDefaultTipiDocumenti fills it, then a
    ''' nine-character INI string (LeggiTipiDocumentiFromINI) or the TipiDocumento table
    ''' (GetTipiDocumentiFromDB) overwrites it. Sigla is the one-letter code that matches both the
    ''' INI keys and the database rows.
    ''' </summary>
    Public Structure structureTD                                                     'STRUTTURA PER LA GESTIONE DEI TIPI DOCUMENTO
        Public Sigla As Char
        Public Descrizione As String
        ''' <summary>
        ''' Numbering group character. The defaults give "1" to most sales types and "2" to "6" to
        ''' the others, and GetTipiDocumentiFromDB replaces it with the table value, or "1" when the
        ''' value is null.
        ''' </summary>
        Public TipoNumerazione As Char
        Public Abilitato As Boolean
        Public AbilitatoNuovoCliente As Boolean
        Public GestionePagamenti As Boolean
        Public DocumentoDiDefault As Boolean
        ''' <summary>
        ''' Pricing mode character, taken unchecked from position 5 of the INI string; the defaults
        ''' use only "S" and "M".
        ''' </summary>
        Public TipoValorizzazione As Char
        Public GestioneIVA As Boolean
        Public SoloArtCaricati As Boolean
        Public RaggruppaCausali As Boolean
        ''' <summary>
        ''' Copies to print, read from the ninth INI character, so the INI can only set 0 to 9.
        ''' </summary>
        Public NumeroCopie As Short
    End Structure
    ''' <summary>
    ''' Created in AttivazioneAmbiente when still Nothing, and set back to Nothing in the Finally of
    ''' Main.
    ''' </summary>
    Friend gCliente As clCliente
    ''' <summary>
    ''' Upper bound 13 gives the 14 slots gTD.FirstTD to gTD.LastTD. Several loops in this module
    ''' run 0 To 13 literally, so a new document type needs the bound, the enum and those loops
    ''' changed together.
    ''' </summary>
    Public gTipoDocumento(13) As structureTD

    ''' <summary>
    ''' Discount-campaign data of an article, kept in structurePS.CampagnaSconto: three discount
    ''' slots, each with a reason, an amount and a type, laid out as in structurePS.
    ''' </summary>
    Friend Structure structureCS                                                     'STRUTTURA PER LA GESTIONE DEGLI ARTICOLI A CAMPAGNE DI SCONTI ABBINATE
        Dim ID As Integer
        Dim Codice As String
        Dim Descrizione As String
        Dim QtaMinima As Decimal
        Dim Prezzo As Decimal
        Dim CausaleSconto1 As String
        Dim CausaleSconto2 As String
        Dim CausaleSconto3 As String
        Dim Sconto1 As Decimal
        Dim Sconto2 As Decimal
        Dim Sconto3 As Decimal
        Dim TipoSconto1 As String
        Dim TipoSconto2 As String
        Dim TipoSconto3 As String
        Dim PrendiX As Short
        Dim PaghiY As Short
    End Structure

    ''' <summary>
    ''' Element type of gStampeArticoliCategoria (101 slots). Categoria ties a print to an article
    ''' category, and the three flags mirror structureSR.
    ''' </summary>
    Public Structure structureSC                                                     'STRUTTURA PER LA GESTIONE DELLE STAMPE DEGLI ARTICOLI A CATEGORIE
        Dim Nome As String
        Dim Abilitata As Boolean
        Dim Obbligatoria As Boolean
        Dim Selezionata As Boolean
        Dim Categoria As Short
    End Structure

    ''' <summary>
    ''' Price of an article for the current customer: a price, up to three discounts each with its
    ''' reason and type, the nested campaign, and FlagPrezzoNetto.
    ''' </summary>
    Friend Structure structurePS                                                     'STRUTTURA PER LA GESTIONE DEI PREZZI DI UN ARTICOLO SPECIFICO PER IL CLIENTE SELEZIONATO
        Dim Prezzo As Decimal
        Dim CausaleSconto1 As String
        Dim CausaleSconto2 As String
        Dim CausaleSconto3 As String
        Dim Sconto1 As Decimal
        Dim Sconto2 As Decimal
        Dim Sconto3 As Decimal
        Dim TipoSconto1 As String
        Dim TipoSconto2 As String
        Dim TipoSconto3 As String
        Dim CampagnaSconto As structureCS
        Dim FlagPrezzoNetto As Boolean
    End Structure

    ''' <summary>
    ''' Shared DataSet. Cancella_DATABASE clears it when the database file is deleted, so no rows of
    ''' the old file stay cached.
    ''' </summary>
    Public gDS As New DataSet
    ''' <summary>
    ''' The single connection used by every Esegui* helper, FillDataSet, PopolaTabella and the
    ''' Get*FromDB readers, all of which expect it to be open. OpenDBConnection, BackupDB and
    ''' RipristinoDBBackup set its ConnectionString from gConnStr before opening it.
    ''' </summary>
    Public gConn As New SqlCeConnection
    Public gConnStr As String
    Public gShare_Mapped As Boolean
    Public gDBVersion As String
    Public gTipoRecord As String


    Friend Enum gTipoCOM                                                             'COSTANTI PER PARAMETRI TIPO TX/RX DELLA ROUTINE DI COMUNICAZIONE
        TRASMISSIONE_RIORDINO
        TRASMISSIONE
        RICEZIONE
        TRASMISSIONE_RICEZIONE
    End Enum

    ''' <summary>
    ''' Read from the INI key QtaInsMode, with UPDATE as the default.
    ''' </summary>
    Public Enum gQtaInsModeType As Short                                             'COSTANTI MODALITA' DI INSERIMENTO QTA
        UPDATE
        ADD
    End Enum

    ''' <summary>
    ''' The values double as indices into gCausaleRiga (bounds 0 to 10). First_Causale and Vendita
    ''' share 1, Last_Causale and CausaleNeutra share 10, and ResoV takes 6 although it is listed
    ''' after 9. SetCausaliRiga never fills slot 0.
    ''' </summary>
    Public Enum gCausale As Short                                                    'COSTANTI PER LE CAUSALI DI RIGA O DI FOOTER
        First_Causale = 1S
        Vendita = 1S
        Omaggio = 2S
        ScontoMerce = 3S
        ResoVendibile = 4S
        ResoNonVendibile = 5S
        CaricoCamion = 7S
        ScaricoCamion = 8S
        RettificaGiacenza = 9S
        ResoV = 6S                                                                   'Compatibilita' per Export su EDP
        CausaleNeutra = 10S
        Last_Causale = 10S
    End Enum

    ''' <summary>
    ''' Row reasons of the gift campaigns read by the import: the article sold (FC) and the article
    ''' given (MI).
    ''' </summary>
    Public Enum CausaleRiga As Short
        FC = gCausale.Vendita
        MI = gCausale.Omaggio
    End Enum

    ''' <summary>
    ''' Reason chosen in the article search (gCausaleScelta). 0 is Vendita, the reason the search
    ''' falls back to.
    ''' </summary>
    Public Enum eCausale
        ''' <summary>
        ''' Numbered differently from gCausale (Omaggio is 5 here and 2 there), so a value of one
        ''' enum cannot be cast to the other.
        ''' </summary>
        Vendita = 0
        SconotoMerce = 3
        Omaggio = 5
        ResoVendibile = 6
        ResoNonVendibile = 7
        ResoDiretto = 8
        VenditaNeutra = 9
    End Enum

    ''' <summary>
    ''' The row reasons of gCausale under the names the article search uses. Giacenza is the row of a
    ''' reso vendibile document, which puts the goods back in stock; OrdineClienteResoF takes goods
    ''' off the truck and ResoMagazzino is the row of an inventory adjustment.
    ''' </summary>
    Public Enum eCausaleRiga As Short
        Vendita = gCausale.Vendita
        Omaggio = gCausale.Omaggio
        ScontoMerce = gCausale.ScontoMerce
        Giacenza = gCausale.ResoVendibile
        ResoNonVendibile = gCausale.ResoNonVendibile
        ResoVendibile = gCausale.ResoV
        CaricoMerce = gCausale.CaricoCamion
        OrdineClienteResoF = gCausale.ScaricoCamion
        ResoMagazzino = gCausale.RettificaGiacenza
        VenditaNeutra = gCausale.CausaleNeutra
    End Enum

    ''' <summary>
    ''' Customer fields required for a new customer (gDatiClienteNUOVO): none, all of them, or the
    ''' name with the fiscal code or VAT number.
    ''' </summary>
    Public Enum GestClientiIniziale As Short
        Manuale = 0
        DatiAnasid_Disponibili = 1
        DatiAnasid_Non_Disponibili = 2
    End Enum

    ''' <summary>
    ''' Resolution factor of the device (cApp): ALTO devices use the 32 px images.
    ''' </summary>
    Public Enum ApparatoTipo
        BASSO = 1
        ALTO = 2
    End Enum

    ''' <summary>
    ''' Buttons of the button bar: each command counts one button.
    ''' </summary>
    Public Enum Comandi
        Esci = 1
        Avanti = 1
    End Enum

    ''' <summary>
    ''' Read from the INI with "T" as the default and replaced by GetTipoGestioneFromDB. The value
    ''' "P" makes the default of ForceRXAfterTX False.
    ''' </summary>
    Public gTipoGestione As String                                                   'TIPO GESTIONE DA CONFIG.ENTRY
    Public gRicercaArticoliDefault As String
    Public gRicercaDesART As String
    Public gRicercaClientiDefault As String
    Public gRicercaDesCLI As String
    ''' <summary>
    ''' The initial values equal the INI defaults used in LeggiParametriFileINI, so these fields
    ''' hold the same value before and after the INI is read when the keys are absent.
    ''' </summary>
    Public gNuoviSconti As String = "N"
    Public gNuoviScontiCumulativi As String = "S"
    Public Enum gTD As Short                                                         'COSTANTI PER TIPO DOCUMENTO
        ''' <summary>
        ''' FirstTD and BollaIVATA share 0, FirstTDMag and RIORDINO share 10, and LastTDMag, LastTD
        ''' and INVENTARIO share 13. sql_EscludiDocumentiMagazzino loops from FirstTDMag to
        ''' LastTDMag, so a new warehouse type must stay inside that range.
        ''' </summary>
        FirstTD = 0S

        'DOCUMENTI DI VENDITA
        BollaIVATA = 0S
        BollaNonIVATA = 1S
        BOLLAQTA = 2S
        FATTURA = 3S
        ResoVENDIBILE = 4S
        ORDINE = 5S
        ORDINE_DIFFERITO = 6S
        PREORDINE = 7S
        NOTA_ACCREDITO = 8S
        CONTO_VISIONE = 9S

        'DOCUMENTI DI MAGAZZINO
        FirstTDMag = 10S
        RIORDINO = 10S
        INTEGRAZIONE_CARICO = 11S
        MOVIMENTO_MERCE = 12S
        INVENTARIO = 13S
        LastTDMag = 13S

        LastTD = 13S
    End Enum

    ''' <summary>
    ''' The document types of gTD under the names the article search uses: CaricoMerce is the reso
    ''' vendibile document, OrdineAlFornitore the load integration, OrdineAlCliente the goods
    ''' movement (whose sign chooses load or unload) and ResoMagazzino the inventory.
    ''' </summary>
    Public Enum eTipoDocumento As Short
        CaricoMerce = gTD.ResoVENDIBILE
        OrdineAlCliente = gTD.MOVIMENTO_MERCE
        Riordino = gTD.RIORDINO
        OrdineAlFornitore = gTD.INTEGRAZIONE_CARICO
        ResoMagazzino = gTD.INVENTARIO
    End Enum

    Public Enum gExpMode                                                             'COSTANTI PER LA MODALITA' DI EXPORT
        TUTTO
        NON_TRASMESSO
    End Enum

    Public gBackupExport As Short
    Public gUsaRitardo As Short = 0S
    Public gStampaSospesi As Short = 12S
    Public gNumScontiAbilitati As Short = 1S
    Public gGestioneFidoClienti As Short = 0S
    Public gMonteSospesiSuConfermaDocumento As Short = 0S
    ''' <summary>
    ''' LeggiParametriFileINI turns an empty INI value back into "1".
    ''' </summary>
    Public gPinStampante As String = "1" 'scelta stampante da lista
    Public gRiproponiIncassoFineDocumento As Short = 1S
    Public gRicercaProgressiva As Boolean = False
    Public gPagamentoContanti As String = "1" 'Tipo Pagamento Contanti
    Public gDocumentoIncassoSI As String = "F" 'gli incassi al SI vengono stampati nei documenti
    Public gNoRistampaDocumenti As Short = 1S
    Public gNoReinvioASede As Short = 0S
    Public gLetturaArticoliRimandata As Boolean = False
    Public gRitardoTraLeCopie As Integer = 0I
    Public gRigheAggiunteModuloPrefincatoVal As Integer = 0I
    Public gAbilitaTastoModificaDocumento As Boolean = False
    Public gRecuperaNumLastDocCanc As Boolean                         'recupera ultimo num.progressivo libero dopo cancellazione ultimo documento
    Public gSaltaBollaXE As Boolean = False 'Salta la proposta della lettura della BollaXE nella funzione di conferma del documento (Mi_Conferma_Click)
    Public gUsaNoteLunghe As Boolean = False 'Tasto per cambiare le prime 4 note dell'ordine in 8
    Public gTerminaleComodato As Boolean = False
    Public gSFGEscludiBolleB As Boolean = False
    Public gTotaleQtaRiep As Boolean = False
    Public gCodAgenteSostitutivo As String = "000"
    Public gDesAgenteSostitutivo As String = " "
    Public gNumeroDistinta As Short = "0"
    Public gMessaggioAgente As String = ""

    ''' <summary>
    ''' Per-reason row data filled by SetCausaliRiga. TipoRiga and DesTipoRiga are single characters
    ''' describing the row, and Movimento is the sign applied to available stock.
    ''' </summary>
    Public Structure structureCausaleRiga
        Public TipoRiga As Char                                                  'TIPO RIGA SPECIFICATO IN CausaliMovimento
        Public DesTipoRiga As Char                                               'DESCRIZIONE TIPO TIGA SPECIFICATO IN DetailMovimenti
        Public Movimento As Short                                                '1 - INCREMENTO QTA DISPONIBILI, -1 DECREMENTO QTA DISPONIBILI, 0 NEUTRO
    End Structure
    ''' <summary>
    ''' Eleven slots indexed directly by a gCausale value; slot 0 keeps its defaults.
    ''' </summary>
    Public gCausaleRiga(10) As structureCausaleRiga                                  'CAUSALI PER LE RIGHE DEI DOCUMENTI

    Public gGestioneMagazzino As Boolean                                             'ABILITA LA GESTIONE MAGAZZINO
    ''' <summary>
    ''' Read as a number from GestioneBollaXE. NO makes gNomeCampo_FiltroArtCaricati "QtaIniziale",
    ''' and the other values make it "QtaDisponibile".
    ''' </summary>
    Public gGestioneBollaXE As gBollaXE
    Public Enum gBollaXE
        NO = 0S
        INTEGRALE = 1S
        INTEGRATIVA = 2S
    End Enum
    ''' <summary>
    ''' Column name chosen at the end of LeggiParametriFileINI from gGestioneBollaXE. The giacenze
    ''' variant comes straight from the FiltroStampeGiacenze key, with "QtaDisponibile" as the
    ''' default.
    ''' </summary>
    Friend gNomeCampo_FiltroArtCaricati As String
    Friend gNomeCampo_FiltroArtCaricatiStampeGiacenze As String

    Public gDatiClienteNUOVO As Short
    Public gPromoClienteNUOVO As Boolean
    Public gTipoRataClienteNUOVO As String

    ''' <summary>
    ''' Stored in the INI as numbers and converted to gConnType by position. The TX and RX default
    ''' "3" is therefore RADIO_NetShare, and the reorder default 0 is TEST.
    ''' </summary>
    Public gTipoTX As gConnType                                                      'PARAMETRI TIPO CONNESSIONE
    Public gTipoRX As gConnType
    Public gTipoTXRiordino As gConnType
    Public gIndirizzoFTPEsterno As String
    Public gUtenteFTPEsterno As String
    Public gPasswordFTPEsterno As String
    Public gIndirizzoFTPInterno As String
    Public gUtenteFTPInterno As String
    Public gPasswordFTPInterno As String
    Public gFTPInternoUseDNS As Boolean
    Public gConnessioneInternet As String
    Public gConnessioneTimeOut As Integer
    Public gConnessioneUtente As String
    Public gConnessionePassword As String
    Public gWNETShare As String
    Public gWNETUserName As String
    Public gWNETPassword As String
    ''' <summary>
    ''' Members take 0 to 4 in declaration order. Saved INI numbers depend on that order, so new
    ''' members belong at the end.
    ''' </summary>
    Public Enum gConnType                                                            'COSTANTI PER TIPO CONNESSIONE
        TEST
        GPRS_FTP
        RADIO_FTP
        RADIO_NetShare
        ActiveSync
    End Enum
    Public gUnitaMappata As String = "Z:"

    Public gNumeroCopie As Short

    Public gListinoBase As Short
    Public gModificaTipoDocumento As Boolean
    Public gModificaDocumentoStampato As Boolean
    Public gMantieniCausale As Boolean
    Public gGestioneClienteNuovo As Boolean
    Public gUsaOmaggio As Boolean
    Public gUsaScontoMerce As Boolean
    Public gUsaResoVendibile As Boolean
    Public gUsaResoNonVendibile As Boolean
    Public gUsaCausaleNeutra As Boolean
    Public gArticoliFrequenti As Boolean
    Public gNoAssortimentoCampagne As Boolean
    Public gNoAssortimentoNomeConto As Boolean
    Public gUsaIcone22 As Boolean
    ''' <summary>
    ''' Holds an eCausale value, not a gCausale one.
    ''' </summary>
    Public gCausaleScelta As Integer

    ''' <summary>
    ''' Tab order of the row editor fields. The INI defaults are 1 for quantity, 2 and 3 for confirm
    ''' and cancel, and 4 to 7 for price and the three discounts.
    ''' </summary>
    Public gTabIndexQuantita As Short
    Public gTabIndexPrezzo As Short
    Public gTabIndexSconto1 As Short
    Public gTabIndexSconto2 As Short
    Public gTabIndexSconto3 As Short
    Public gTabIndexConferma As Short
    Public gTabIndexAnnulla As Short
    Public gGestioneCausaliArticolo As Boolean

    ''' <summary>
    ''' Digit taken from the first character of GestioneSconti and capped at 3 after loading.
    ''' gScontiPosVar is True when the second character is "V".
    ''' </summary>
    Public gGestioneSconti As Short
    Public gScontiPosVar As Boolean
    Public gModoPSP As Short

    Public gGestioneLotti As Short = 0S

    Public gStampaPrezzoNettoSconti As Boolean
    Public gPiePAGINA As Short
    Public gSconto1aValore As Short
    Public gNumDecimaliPrezzo As Short
    Public gStampaRiordino As Short = 0S
    Public gTastierinoNumerico As Short = 0S
    Public gStampaOrdine As Short = 0S
    Public gNoteArticoliTelnevex As Short = 0S
    ''' <summary>
    ''' Printer types. The INI stores the member position, and LeggiParametriFileINI derives the
    ''' page, body and footer lengths from it.
    ''' </summary>
    Public Enum gSTAMPANTE
        Intermec
        RW420
        DACOM
        Custom_SPrint
        Krell_KI_80
        Citizen_PD24
    End Enum
    Public gCambiaStampante As Boolean
    Public gTipoStampa As gSTAMPANTE
    Public gBTPrinterAttiva As String
    Public gBTPrinterGV As String
    Public gBTPrinterFG As String
    Public gPortaCom As String

    ''' <summary>
    ''' Replaced by the INI value PortaComBaud, whose default is an empty string, so this 4800 only
    ''' stands until the INI is read.
    ''' </summary>
    Public gPortaComBaud As String = CStr(4800)
    Public gPortaComByteSize As Integer = 8
    Public gPortaComParity As Integer = 0
    Public gPortaComStopBit As Integer = 1
    Public gPortaComRThreshold As Integer = 8

    ''' <summary>
    ''' Page, body and footer lengths set per printer in LeggiParametriFileINI, then overridable
    ''' from the INI. gLungCORPOXE gets a value for only two of the printer types.
    ''' </summary>
    Public gLungPAGINA As Short
    Public gLungCORPO As Short
    Public gLungCORPOXE As Short
    Public gInviaSoloDocumenti As Short = 0S
    Public gPathLayout As String = ""
    Public gStampaSaldoCliente As Short
    Public gStampaIncassi As Short

    Public Enum gMENU                                                                'MENUS DISPONIBILI
        START = 1
        MAIN = 2
        INTERROGA = 3
        MAGAZZINO = 4
        TXRX = 5
        FINEGIORNATA = 6
    End Enum
    Public gMENUAttivo As gMENU                                                      'MENU IN USO

    ''' <summary>
    ''' Seventeen summary prints (slots 0 to 16), named in LeggiParametriFileINI and flagged from
    ''' the keys StampaRiepilogo1 to StampaRiepilogo17.
    ''' </summary>
    Public gStampeRiepilogo(16) As structureSR                                       'STAMPE RIEPILOGO
    Public Structure structureSR
        Dim Nome As String
        Dim Abilitata As Boolean
        Dim Obbligatoria As Boolean
        Dim Selezionata As Boolean
    End Structure

    ''' <summary>
    ''' Events passed to Aggiorna_Flags; each one updates its own subset of the flags.
    ''' </summary>
    Friend Enum AggiornaFlags                                                        'UTILIZZATO PER GLI AGGIORNAMENTI DEI FLAGS
        Dopo_Ricrea_DB = 1
        Dopo_Salva_Doc = 2
        Dopo_Elimina_Doc = 3
        Dopo_Incasso = 4
        Inizio_Giorno = 5
        Fine_Giorno = 6
        Eseguita_TX = 7
        Azzera_DataUltimoDoc = 8
        Conferma_BollaXE = 9
    End Enum

    Public gStampeArticoliCategoria(100) As structureSC                              'STAMPE ARTICOLI PER CATEGORIA
    Friend gCatArt1_Empty As Boolean
    Friend gCatArt1_Speciali_Empty As Boolean
    Friend gCatArt2_Empty As Boolean

    ''' <summary>
    ''' Numeric form of gCodAgente, set at the end of LeggiParametriFileINI. GetTipoGestioneFromDB
    ''' puts it unquoted into its query.
    ''' </summary>
    Public gAgente As Integer
    Public gCodAgente As String
    Public gAgenteRagSociale As String
    Public gAgenteModPrezzi As Boolean
    Public gAgenteModSconti As Boolean

    Public gNumDocMultiBolla As Integer                                                  'NUMERO ULTIMO DOCUMENTO EMESSO
    Public gTargaCamion As String                                                    'TARGA AUTOMEZZO

    Public gRisposta As DialogResult
    Public gResult As Boolean

    Public gCancSospesi As Boolean
    Public gImportoTicket As Decimal

    Public gImportoIncassato As Decimal                                                  'IMPORTI INCASSATI/NON INCASSATI
    Public gImportoCommissione As Decimal
    Public gImportoMonteSospeso As Decimal
    Public gIncassoDaStampare As Decimal

    Public gStampaDoc As Boolean
    Public gDocStampa As Integer

    Public gClienteAssortimento As Integer
    Public gClienteFrequenti As Integer

    Public gIncassoTotDettPartite As Boolean
    Public gQtaInsMode As gQtaInsModeType
    Public gResoSuRiordino As Boolean
    Public gCancellazioneLibera As Boolean

    Public gExportMode As gExpMode

    Public gRicreaDBPreImport As Boolean                                             'RICREA GESTIONE-UPDATE STRUTTURA DB PRIMA DI UN NUOVO IMPORT
    Public gRicreaDBPostExport As Boolean                                            'RICREA GESTIONE-UPDATE STRUTTURA DB ALLA CONFERMA EXPORT
    Public gForceRXAfterTX As Boolean                                                'EFFETTUA SEMPRE UNA RX DOPO LA RISPOSTA DELLA TX
    Public gSovrascriviFileAP As Boolean                                             'SOVRASCRIVI FILE *.APX ESPORTATI

    ''' <summary>
    ''' gTipoUltimoDoc through gUltimaBollaXE mirror the [Flags] section of gFileFlags.
    ''' Check_FileFlags loads them at startup and Aggiorna_Flags rewrites them after each event, so
    ''' the file and these fields must change together.
    ''' </summary>
    Public gTipoUltimoDoc As String
    Public gNumeroUltimoDoc As Integer
    ''' <summary>
    ''' gAppPath is the folder of the running assembly, gROMPath is the storage card folder (empty
    ''' when there is none), and gPath is whichever of the two holds the INI, flags, log and AI
    ''' codes files.
    ''' </summary>
    Public gAppPath As String
    Public gROMPath As String
    Public gPath As String
    Public gDataUltimoDoc As String
    Public gInizioGiorno As Boolean
    Public gFineGiorno As Boolean
    Public gEseguitaTX As Boolean
    Public gBollaXEIniziale As Integer
    Public gUltimaBollaXE As Integer
    Public gDataDocumenti As Date
    Public gVersion As String                                                        'VERSIONE PROGRAMMA
    Public gAppName As String                                                        'NOME DEL PROGRAMMA IN ESECUZIONE RICAVATO DAL NOME DELLA DLL DI CALL
    Public gFileAI As String                                                         'PATH FILE CON CODICI A.I.
    Public gFileIni As String                                                        'PATH FILE INI DEL PROGRAMMA IN USO
    Public gFileFlags As String                                                      'PATH FILE FLAGS DEL PROGRAMMA IN USO
    Friend gFileLOG As String                                                        'PATH FILE LOG DEL PROGRAMMA IN USO
    Friend Const FileLOG_RECORDLEN As Integer = 64I                                  'RECORD LENGTH NEL FILELOG

    Public cApp As New cApplication
    Friend LaserBtn As String
    Public gGiacenzeGadget As Boolean
    Public gRecuperoIVAOmaggi As Boolean
    Public gCambioDataUtente, gCambioOraUtente As Boolean
    Public gUtente, gPassword, gPWAdmin, gPWMagProtetto As String
    Public gPromoOmaggi, gGestioneAssegni, gGestionePartiteAperte As Boolean

    Public gImportPath As String
    Public gExportPath As String
    Public gBackUpPath As String
    Public gDatabasePath As String
    Public gDatabaseFile As String

    Public gTastiera As Boolean
    Public gTastoSceltaRapida As Short
    Public gScanner As Boolean
    Public gRicercaPerCategoria As Short
    Public gCodArtLen As Short
    Public gCodCliLen As Short
    Public gGiacenzaSuperabile As Short

    Public gOmaggioLibero As Boolean
    Public gQtaDefault As Decimal

    Public gDesVoce1 As String
    Public gDesVoce2 As String
    Public gDesVoce3 As String
    Public gDesVoce4 As String
    Public gDesVoce5 As String
    Public gDesVoce6 As String
    Public gDesVoce7 As String
    Public gDesVoce8 As String

    Public gLinguaSO As String
    Public gPersonalizzazione As String

    Public gAnnullaIncassi As Boolean                 'Abilita/Disabilita la funzione di Annulla Incasso
    Public gEsportaIncassiDoc As Boolean                                             'Esporta gli incassi su documenti
    Public gFiltraArtCarico As Boolean

    Friend Const CATART_PRIORITARI As Integer = -99I                                 'CATEGORIA ARTICOLI PRIORITARI
    Friend Const CATART_ASSORTIMENTI As Integer = -98I                               'CATEGORIA ARTICOLI ASSORTIMENTO
    Friend Const CATART_CAMPAGNEOMAGGI As Integer = -97I                             'CATEGORIA ARTICOLI CAMPAGNE OMAGGIO
    Friend Const CATART_CAMPAGNESCONTI As Integer = -96I                             'CATEGORIA ARTICOLI CAMPAGNE SCONTI MERCE
    Friend Const CATART_ELENCOARTICOLI As Integer = -95I

    ''' <summary>
    ''' Created last in AttivazioneAmbiente, so it stays Nothing when startup ends early. Main
    ''' checks for that before unregistering the key.
    ''' </summary>
    Friend msgWindow As Dorvalin.myMessageWindow

    ''' <summary>
    ''' Native kernel call used by HardReset and WarmBoot with the same control code and no buffers.
    ''' </summary>
    Declare Function KernelIoControl Lib "coredll.dll" ( _
            ByVal dwIoControlCode As Int32, _
            ByVal lpInBuf As IntPtr, _
            ByVal nInBufSize As Int32, _
            ByVal lpOutBuf As IntPtr, _
            ByVal nOutBufSize As Int32, _
            ByVal lpBytesReturned As Int32) As Int32

    Declare Sub SetCleanRebootFlag Lib "coredll.dll" ()
    ''' <summary>
    ''' Both power status calls fill the class instance passed in. GetBatteryStatus compares the Ex2
    ''' return value with the marshalled size of the class to tell whether it was filled.
    ''' </summary>
    Declare Function GetSystemPowerStatusEx Lib "coredll.dll" ( _
            ByVal lpSystemPowerStatus As SYSTEM_POWER_STATUS_EX, _
            ByVal fUpdate As Boolean) As UInt32

    Declare Function GetSystemPowerStatusEx2 Lib "coredll.dll" ( _
            ByVal lpSystemPowerStatus As SYSTEM_POWER_STATUS_EX2, _
            ByVal dwLen As UInt32, _
            ByVal fUpdate As Boolean) As UInt32

    ''' <summary>
    ''' Sequential layout makes the fields marshal in declaration order. Their order and widths must
    ''' match the native structure, because GetBatteryStatus checks the returned length against
    ''' Marshal.SizeOf.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class SYSTEM_POWER_STATUS_EX2
        Public ACLineStatus As Byte
        Public BatteryFlag As Byte
        Public BatteryLifePercent As Byte
        Public Reserved1 As Byte
        Public BatteryLifeTime As UInt32
        Public BatteryFullLifeTime As UInt32
        Public Reserved2 As Byte
        Public BackupBatteryFlag As Byte
        Public BackupBatteryLifePercent As Byte
        Public Reserved3 As Byte
        Public BackupBatteryLifeTime As UInt32
        Public BackupBatteryFullLifeTime As UInt32
        Public BatteryVoltage As UInt32
        Public BatteryCurrent As UInt32
        Public BatteryAverageCurrent As UInt32
        Public BatteryAverageInterval As UInt32
        Public BatterymAHourConsumed As UInt32
        Public BatteryTemperature As UInt32
        Public BackupBatteryVoltage As UInt32
        Public BatteryChemistry As Byte
    End Class

    ''' <summary>
    ''' Shorter structure for GetSystemPowerStatusEx, with the same leading fields as
    ''' SYSTEM_POWER_STATUS_EX2.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class SYSTEM_POWER_STATUS_EX
        Public ACLineStatus As Byte
        Public BatteryFlag As Byte
        Public BatteryLifePercent As Byte
        Public Reserved1 As Byte
        Public BatteryLifeTime As UInt32
        Public BatteryFullLifeTime As UInt32
        Public Reserved2 As Byte
        Public BackupBatteryFlag As Byte
        Public BackupBatteryLifePercent As Byte
        Public Reserved3 As Byte
        Public BackupBatteryLifeTime As UInt32
        Public BackupBatteryFullLifeTime As UInt32
    End Class

    ''' <summary>
    ''' Values are not in declaration order (diverso 0, uguale 1, magUguale 3, minUguale 5) and 6 is
    ''' unused. NumOp repeats the same numbers for the operators the two enums share.
    ''' </summary>
    Public Enum StrOp                                                                'ENUMERATION PER LE OPERAZIONI CON CAMPI STRINGA DA PASSARE ALLA FUNZIONE FILTRATBL
        uguale = 1                                                                   'OPERATORI RELAZIONALI DI CONFRONTO
        maggiore = 2S
        minore = 4S
        magUguale = 3S
        minUguale = 5S
        diverso = 0S
        SLike = 7S
        LikeD = 8S
        SLikeD = 9S
        isNull = 10S
    End Enum

    Public Enum NumOp                                                                'ENUMERATION PER LE OPERAZIONI NUMERICHE DA PASSARE ALLA FUNZIONE FILTRATBL
        uguale = 1                                                                   'OPERATORI RELAZIONALI DI CONFRONTO
        maggiore = 2S
        minore = 4S
        magUguale = 3S
        minUguale = 5S
        diverso = 0S
        isNull = 10S
    End Enum

    ''' <summary>
    ''' One condition for the array overload of filtraTbl. isStr enables the SLike, LikeD and SLikeD
    ''' tests on that column.
    ''' </summary>
    Public Structure fltrCond                                                        'STRUTTURA PER IMPOSTARE UN ARRAY DI CONDIZIONI PER FILTRARE UNA DATATABLE CON LA FUNZIONE filtraTbl
        Public colName As String
        Public oper As StrOp
        Public val As String
        Public isStr As Boolean
        Public Sub New(ByVal aColName As String, ByVal aOper As StrOp, ByVal aVal As String, ByVal aIsStr As Boolean)
            colName = aColName
            oper = aOper
            val = aVal
            isStr = aIsStr
        End Sub
    End Structure

    ''' <summary>
    ''' Runs the startup steps in the order they depend on each other: version and folders, storage
    ''' folder, AI codes, the INI (recovered from another folder if missing), row reasons, flags,
    ''' the customer object, an optional database restore and the hot-key window. It returns early
    ''' when the INI is missing and cannot be recovered, or cannot be parsed. In that case msgWindow
    ''' and the database stay untouched, and Main still runs the splash form.
    ''' </summary>
    Private Sub AttivazioneAmbiente()
        'impostazione del cursore in attesa
        Cursor.Current = Cursors.WaitCursor
        Cursor.Show()

        'ATTIVAZIONE DELL'AMBIENTE
        gVersion = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
        gAppName = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
        gAppPath = System.Reflection.Assembly.GetExecutingAssembly.Location
        gAppPath = System.IO.Path.GetDirectoryName(gAppPath)

        ' StorageCard falls back to "\Storage Card" when no card entry is found. The existence
        ' test then empties gROMPath, so gPath becomes the application folder.
        gROMPath = StorageCard("\Storage Card")
        If Not System.IO.Directory.Exists(gROMPath) Then gROMPath = ""
        If gROMPath = "" Then
            gPath = gAppPath
        Else
            gPath = gROMPath
        End If
        ' Loaded before the INI because finding the codes file needs only gPath.
        gFileAI = System.IO.Path.Combine(gPath, "AICODES.TXT")
        Call Load_AICodes()

        ' The INI, flags and log files take the assembly name; for example, an assembly named
        ' "App" reads "App.INI" and "App.FLG" from gPath.
        gFileIni = System.IO.Path.Combine(gPath, gAppName & ".INI")
        gFileFlags = System.IO.Path.Combine(gPath, gAppName & ".FLG")
        gFileLOG = System.IO.Path.Combine(gPath, gAppName & ".LOG")
        Dim PathRecuperoINI As String = ""
        ' Recupera_FileINI moves an INI with the same name from a card or the application folder
        ' and returns that folder. Check_FileFlags later uses the folder to move the old flags
        ' file as well.
        If Not System.IO.File.Exists(gFileIni) Then
            If Not Recupera_FileINI(PathRecuperoINI) Then
                MessageBox.Show("File '" & gFileIni & "' mancante!", gAppName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If
        Try
            ' Any exception while parsing, such as a non-numeric value or a string that is too
            ' short, is reported as a wrong parameters file and stops the startup.
            Call LeggiParametriFileINI()
            ' An empty BackUpPath value falls back to gPath.
            If gBackUpPath = "" Then gBackUpPath = gPath
        Catch ex As Exception
            MessageBox.Show("File dei parametri '" & gFileIni & "' ERRATO!", "ATTENZIONE", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try

        ' Independent of the INI; it must run before any document row is built.
        Call SetCausaliRiga()

        ' Runs with AzzeraFlags at its default of True, so the fields are zeroed before the file
        ' values are read.
        Call Check_FileFlags(PathRecuperoINI)
        gDataDocumenti = Now
        If gCliente Is Nothing Then gCliente = New clCliente

        ' A restore is offered only when the database file is missing and a file of the same name
        ' exists in gBackUpPath. Answering No leaves the database file absent.
        If Not System.IO.File.Exists(gDatabaseFile) Then
            If System.IO.File.Exists(System.IO.Path.Combine(gBackUpPath, System.IO.Path.GetFileName(gDatabaseFile))) Then
                If MessageBox.Show("       ATTENZIONE   " & vbCrLf & _
                                   "********************" & vbCrLf & _
                                   "Database non trovato." & vbCrLf & vbCrLf & _
                                   "Ripristinare" & vbCrLf & _
                                   "il database dell'ultimo salvataggio di backup?" & vbCrLf, _
                                   gAppName, _
                                   MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Error, _
                                   MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    Call RipristinoDBBackup()
                End If
            End If
        End If

        ' Created after everything else, so the key is registered only once the earlier steps have
        ' completed.
        msgWindow = New myMessageWindow()
        RegisterHKeys.RegisterRecordKey(msgWindow.Hwnd)

        'IMPOSTAZIONE DEL CURSORE STANDARD
        Cursor.Current = Cursors.Default
        Cursor.Show()
    End Sub

    ''' <summary>
    ''' Only one instance named "Dorvalin" may run. The Finally closes the connection, disposes the
    ''' forms and unregisters the key. The device is warm-booted only when an exception escaped
    ''' startup or the message loop.
    ''' </summary>
    Public Sub Main()
        ' Stays False unless Application.Run returns normally; the Finally uses it to decide on
        ' the warm boot.
        Dim blnNormal As Boolean

        If FullScreen.IsInstanceRunning("Dorvalin") Then
            MessageBox.Show("Applicazione già in esecuzione.", "Dorvalin", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Else
            Try
                AttivazioneAmbiente()

                ' Blocks until the message loop started on the splash form ends.
                Application.Run(frmSplash)

                blnNormal = True
            Catch ex As Exception
                blnNormal = False
                MessageBox.Show("ATTENZIONE! Si è verificato un errore." & vbCrLf & ex.Message & vbCrLf & gAppName & " sarà riavviato.", "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Finally
                If Not gConn Is Nothing Then
                    Call CloseDBConnection()
                    gConn.Dispose()
                End If

                If Not gCliente Is Nothing Then
                    gCliente = Nothing
                End If

                'DISPOSE DI TUTTE LE MASCHERE
                Call formsDispose()

                If Not msgWindow Is Nothing Then
                    RegisterHKeys.UnRegisterRecordKey(msgWindow.Hwnd)
                End If

                If Not blnNormal Then
                    Call WarmBoot()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads every setting from one clINIFile instance and writes missing or short values back with
    ''' SetStringValue. It then saves and disposes the file, expands the "%SC%" (gPath) and "%AP%"
    ''' (gAppPath) placeholders, creates the folders and builds gConnStr. Exceptions are not caught
    ''' here and reach AttivazioneAmbiente. The order of the reads matters wherever a later default
    ''' uses an earlier value.
    ''' </summary>
    Friend Sub LeggiParametriFileINI()
        Dim ix As Integer
        Dim IniFile As clINIFile
        Dim sGestione As String

        IniFile = New clINIFile(gFileIni)
        ' Read first because LeggiTipiDocumentiFromINI puts it at the end of every default
        ' document string.
        gNumeroCopie = IniFile.GetValue("Stampa", "NumeroCopie", 0, )

        gDesVoce1 = IniFile.GetValue("NotaSpese", "Voce1", " ", )
        gDesVoce2 = IniFile.GetValue("NotaSpese", "Voce2", " ", )
        gDesVoce3 = IniFile.GetValue("NotaSpese", "Voce3", " ", )
        gDesVoce4 = IniFile.GetValue("NotaSpese", "Voce4", " ", )
        gDesVoce5 = IniFile.GetValue("NotaSpese", "Voce5", " ", )
        gDesVoce6 = IniFile.GetValue("NotaSpese", "Voce6", " ", )
        gDesVoce7 = IniFile.GetValue("NotaSpese", "Voce7", " ", )
        gDesVoce8 = IniFile.GetValue("NotaSpese", "Voce8", " ", )

        gCodAgente = IniFile.GetValue("SetUp", "CodAgente", "000", )
        gUtente = IniFile.GetValue("SetUp", "UTENTE", "", )
        ' Password fields use GetCryptedValue; the other keys use GetValue or GetBoolValue.
        gPassword = IniFile.GetCryptedValue("SetUp", "PASSWORD")
        gCambioDataUtente = IniFile.GetBoolValue("SetUp", "CambioDataUtente", True)
        gCambioOraUtente = IniFile.GetBoolValue("SetUp", "CambioOraUtente", True)
        gPWAdmin = IniFile.GetCryptedValue("SetUp", "PWADMIN", "<ADMIN_PASSWORD>")
        gPWMagProtetto = IniFile.GetCryptedValue("SetUp", "PWMagProtetto", "")
        gPagamentoContanti = IniFile.GetValue("SetUp", "PagamentoContanti", "1", )
        gDocumentoIncassoSI = IniFile.GetValue("SetUp", "DocumentoIncassoSI", "F", )

        gSconto1aValore = IniFile.GetValue("SetUp", "Sconto1aValore", 0, )
        gListinoBase = IniFile.GetValue("SetUp", "ListinoBase", 0, )
        gModificaTipoDocumento = IniFile.GetBoolValue("SetUp", "ModificaTipoDocumento", False)
        gModificaDocumentoStampato = IniFile.GetBoolValue("SetUp", "ModificaDocumentoStampato", False)
        gStampaPrezzoNettoSconti = IniFile.GetBoolValue("SetUp", "StampaPrezzoNettoSconti", False)
        gMantieniCausale = IniFile.GetBoolValue("SetUp", "MantieniCausale", False)
        gGestioneClienteNuovo = IniFile.GetBoolValue("SetUp", "Gestione", False)
        gUsaOmaggio = IniFile.GetBoolValue("SetUp", "UsaOmaggio", True)
        gUsaScontoMerce = IniFile.GetBoolValue("SetUp", "UsaScontoMerce", True)
        gUsaCausaleNeutra = IniFile.GetBoolValue("SetUp", "UsaCausaleNeutra", True)
        gUsaResoVendibile = IniFile.GetBoolValue("SetUp", "UsaResoVendibile", True)
        gUsaResoNonVendibile = IniFile.GetBoolValue("SetUp", "UsaResoNonVendibile", True)
        gNoAssortimentoCampagne = IniFile.GetBoolValue("SetUp", "NoAssortimentoCampagne", True)
        gNoAssortimentoNomeConto = IniFile.GetBoolValue("SetUp", "NoAssortimentoNomeConto", True)
        gUsaIcone22 = IniFile.GetBoolValue("SetUp", "UsaIcone22", True)
        gArticoliFrequenti = IniFile.GetBoolValue("SetUp", "ArticoliFrequenti", True)
        gNumDecimaliPrezzo = IniFile.GetValue("SetUp", "NumDecimaliPrezzo", 2, )
        gNumScontiAbilitati = IniFile.GetValue("SetUp", "NumScontiAbilitati", 1, )
        gTabIndexQuantita = IniFile.GetValue("SetUp", "TabIndexQuantita", 1, )

        gTabIndexPrezzo = IniFile.GetValue("SetUp", "TabIndexPrezzo", 4, )
        gTabIndexSconto1 = IniFile.GetValue("SetUp", "TabIndexSconto1", 5, )
        gTabIndexSconto2 = IniFile.GetValue("SetUp", "TabIndexSconto2", 6, )
        gTabIndexSconto3 = IniFile.GetValue("SetUp", "TabIndexSconto3", 7, )
        gTabIndexConferma = IniFile.GetValue("SetUp", "TabIndexConferma", 2, )
        gTabIndexAnnulla = IniFile.GetValue("SetUp", "TabIndexAnnulla", 3, )
        gNomeCampo_FiltroArtCaricatiStampeGiacenze = IniFile.GetValue("SetUp", "FiltroStampeGiacenze", "QtaDisponibile", )

        gGestioneFidoClienti = IniFile.GetValue("SetUp", "GestioneFidoClienti", 0S, )
        gGestioneCausaliArticolo = IniFile.GetBoolValue("SetUp", "GestioneCausaliArticolo", False)
        gMonteSospesiSuConfermaDocumento = IniFile.GetValue("SetUp", "MonteSospesiSuConfermaDocumento", 0S, )
        gRiproponiIncassoFineDocumento = IniFile.GetValue("SetUp", "RiproponiIncassoFineDocumento", 1S, )
        gNoRistampaDocumenti = IniFile.GetValue("SetUp", "NoRistampaDocumenti", 0S, )
        gStampaRiordino = IniFile.GetValue("SetUp", "StampaRiordino", 1S, )
        gTastierinoNumerico = IniFile.GetValue("SetUp", "TastierinoNumerico", 0S, )
        gStampaOrdine = IniFile.GetValue("SetUp", "StampaOrdine", 0S, )
        gNoteArticoliTelnevex = IniFile.GetValue("SetUp", "NoteArticoliTelnevex", 0S, )
        gInviaSoloDocumenti = IniFile.GetValue("SetUp", "InviaSoloDocumenti", 0S, )
        gNuoviSconti = IniFile.GetValue("SetUp", "NuoviSconti", "N", )
        gNuoviScontiCumulativi = IniFile.GetValue("SetUp", "NuoviScontiCumulativi", "S", )
        gRicercaProgressiva = IniFile.GetBoolValue("SetUp", "RicercaProgressiva", False)
        gLetturaArticoliRimandata = IniFile.GetBoolValue("SetUp", "LetturaArticoliRimandata", False)
        gAbilitaTastoModificaDocumento = IniFile.GetBoolValue("SetUp", "AbilitaTastoModificaDocumento", False)
        gRitardoTraLeCopie = Convert.ToInt32(IniFile.GetValue("SetUp", "RitardoTraLeCopie", 0I, ))

        gNoReinvioASede = IniFile.GetBoolValue("SetUp", "NoReinvioASede", False)
        gGestioneLotti = IniFile.GetValue("SetUp", "GestioneLotti", 0S, )

        gRigheAggiunteModuloPrefincatoVal = Convert.ToInt32(IniFile.GetValue("SetUp", "RigheAggiunteModuloPrefincatoVal", 0S, ))

        gSaltaBollaXE = IniFile.GetBoolValue("SetUp", "SaltaBollaXE", False)
        gUsaNoteLunghe = IniFile.GetBoolValue("SetUp", "UsaNoteLunghe", False)

        gTerminaleComodato = IniFile.GetBoolValue("SetUp", "TerminaleComodato", False)
        gSFGEscludiBolleB = IniFile.GetBoolValue("SetUp", "SFGEscludiBolleB", False)
        gTotaleQtaRiep = IniFile.GetBoolValue("SetUp", "TotaleQtaRiep", False)

        'PARAMETRI DATABASE: PATH E PASSWORD DATABASE
        gDatabasePath = IniFile.GetValue("SetUp", "SqlDatabasePath", gAppPath)
        ' The database folder defaults to gAppPath. The file name and password are combined into
        ' gConnStr only after the placeholders have been expanded.
        Dim sDatabaseFile As String = IniFile.GetValue("SetUp", "SqlDatabaseFile", "PocketAM.sdf")
        Dim sPassword As String = IniFile.GetCryptedValue("SetUp", "SqlPassword", "<SQL_PASSWORD>")

        'PARAMETRI GESTIONE DATI I/O: PATHS
        gImportPath = IniFile.GetValue("SetUp", "ImportPath", "%AP%\FileImport")
        ' The defaults keep "%AP%", which is expanded further down. With gAppPath "\Program
        ' Files\App", for example, the import folder becomes "\Program Files\App\FileImport" and
        ' is created if missing.
        gExportPath = IniFile.GetValue("SetUp", "ExportPath", "%AP%\FileExport")
        gBackUpPath = IniFile.GetValue("SetUp", "BackUpPath", "%SC%")

        'PARAMETRI GESTIONE DATI TX/RX
        gTipoTX = IniFile.GetValue("SetUp", "TipoTX", "3", )
        ' The strings are converted to gConnType by value, so "3" means the fourth member.
        gTipoRX = IniFile.GetValue("SetUp", "TipoRX", "3", )
        gTipoTXRiordino = IniFile.GetValue("SetUp", "TipoTXRiordino", 0, )
        gIndirizzoFTPEsterno = IniFile.GetCryptedValue("SetUp", "IndirizzoFTPEsterno")
        gUtenteFTPEsterno = IniFile.GetCryptedValue("SetUp", "UtenteFTPE")
        gPasswordFTPEsterno = IniFile.GetCryptedValue("SetUp", "PasswordFTPE")
        gIndirizzoFTPInterno = IniFile.GetCryptedValue("SetUp", "IndirizzoFTPInterno")
        gUtenteFTPInterno = IniFile.GetCryptedValue("SetUp", "UtenteFTPI")
        gPasswordFTPInterno = IniFile.GetCryptedValue("SetUp", "PasswordFTPI")
        gFTPInternoUseDNS = IniFile.GetBoolValue("SetUp", "UseDNSFTPI", True)

        gConnessioneInternet = IniFile.GetValue("SetUp", "ConnessioneInternet", "GPRS", )
        gConnessioneTimeOut = IniFile.GetValue("SetUp", "ConnessioneTimeOut", "10", )
        gConnessioneUtente = IniFile.GetValue("SetUp", "ConnessioneUtente", "", )
        gConnessionePassword = IniFile.GetValue("SetUp", "ConnessionePassword", "", )
        gWNETShare = IniFile.GetValue("SetUp", "WNETShare", "", )
        gWNETUserName = IniFile.GetValue("SetUp", "WNETUserName", "", )
        gWNETPassword = IniFile.GetCryptedValue("SetUp", "WNETPassword")

        'PARAMETRI TIPO ppc 
        gTipoGestione = IniFile.GetValue("SetUp", "TipoGestione", "T", )
        gTastiera = IniFile.GetBoolValue("SetUp", "Tastiera", True)
        gTastoSceltaRapida = IniFile.GetValue("SetUp", "TastoSceltaRapida", "115", )
        gScanner = IniFile.GetBoolValue("SetUp", "Scanner", False)
        gRicercaPerCategoria = IniFile.GetValue("SetUp", "RicercaPerCategoria", 0S, )
        gRicercaArticoliDefault = IniFile.GetValue("SetUp", "RicercaArticoliDefault", "CT", )
        gCodArtLen = IniFile.GetValue("SetUp", "RicercaArticoliLungCod", 0S, )
        gRicercaDesART = IniFile.GetValue("SetUp", "RicercaDesART", ">= '{0}'", )
        gRicercaClientiDefault = IniFile.GetValue("SetUp", "RicercaClientiDefault", "C", )
        gCodCliLen = IniFile.GetValue("SetUp", "RicercaClientiLungCod", 0S, )
        gRicercaDesCLI = IniFile.GetValue("SetUp", "RicercaDesCLI", ">= '{0}'", )

        ' The value holds two characters: a digit, then "V" or another character. A one-character
        ' value gets "V" appended and saved: "2" becomes "2V", giving gGestioneSconti 2 and
        ' gScontiPosVar True. An empty value makes the Substring calls throw.
        sGestione = IniFile.GetValue("SetUp", "GestioneSconti", "1V", )

        If sGestione.Length = 1 Then sGestione = IniFile.SetStringValue("SetUp", "GestioneSconti", sGestione & "V")
        gGestioneSconti = CType(sGestione.Substring(0, 1), Integer)
        gScontiPosVar = (sGestione.Substring(1, 1) = "V")
        gModoPSP = IniFile.GetValue("SetUp", "ModoPSP", 1S, )
        gGiacenzaSuperabile = IniFile.GetValue("SetUp", "GiacenzaSuperabile", "0")

        gOmaggioLibero = IniFile.GetBoolValue("SetUp", "OmaggioLibero", False)
        ' Both "." and "," become the current decimal separator. If that leaves more than one
        ' separator, the first is removed: with "," as the separator, "1.234,5" becomes "1,234,5"
        ' and then "1234,5", giving 1234.5. An empty value gives 0.
        Dim QtaDef As String = IniFile.GetValue("SetUp", "QtaDefault", "", )
        QtaDef = QtaDef.Trim
        If QtaDef = "" Then
            gQtaDefault = New Decimal(0)
        Else
            QtaDef = QtaDef.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            QtaDef = QtaDef.Replace(",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            Dim fp As Integer = QtaDef.IndexOf(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            Dim lp As Integer = QtaDef.LastIndexOf(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            If fp <> lp Then QtaDef = QtaDef.Remove(fp, 1)
            gQtaDefault = New Decimal(CType(QtaDef, Double))
        End If

        gQtaInsMode = IniFile.GetValue("SetUp", "QtaInsMode", CShort(gQtaInsModeType.UPDATE), )

        gResoSuRiordino = IniFile.GetBoolValue("SetUp", "ResoRabbocco", False)

        gCancellazioneLibera = IniFile.GetBoolValue("SetUp", "CancellazioneLibera", False)
        gRecuperaNumLastDocCanc = IniFile.GetBoolValue("SetUp", "RecuperaNumLastDocCanc", True)

        gExportMode = IniFile.GetValue("SetUp", "ExportMode", CInt(gExpMode.TUTTO), )

        gRicreaDBPreImport = IniFile.GetBoolValue("SetUp", "RicreaDBPreImport", True)
        gRicreaDBPostExport = IniFile.GetBoolValue("SetUp", "RicreaDBPostExport", False)
        gSovrascriviFileAP = IniFile.GetBoolValue("SetUp", "SovrascriviFileAP", True)

        gBackupExport = IniFile.GetValue("SetUp", "BackupExport", 2S, )
        ' Depends on gTipoGestione, which is read above: the default is True unless the type is
        ' "P".
        gForceRXAfterTX = IniFile.GetBoolValue("SetUp", "ForceRXAfterTX", (gTipoGestione <> "P"))

        gLinguaSO = IniFile.GetValue("SetUp", "LinguaSO", "ITALIANO", )
        gPersonalizzazione = IniFile.GetValue("SetUp", "TipoPers", "", )
        gPersonalizzazione = gPersonalizzazione.ToUpper
        gGiacenzeGadget = IniFile.GetBoolValue("SetUp", "GiacenzeGadget", False)
        gRecuperoIVAOmaggi = IniFile.GetBoolValue("SetUp", "RecuperoIVAOmaggi", True)
        gPromoOmaggi = IniFile.GetBoolValue("SetUp", "PromoOmaggi", True)
        gGestioneAssegni = IniFile.GetBoolValue("SetUp", "GestioneAssegni", True)
        gGestionePartiteAperte = IniFile.GetBoolValue("SetUp", "GestionePartiteAperte", True)

        gAnnullaIncassi = IniFile.GetBoolValue("SetUp", "AnnullaIncassi", False)
        gEsportaIncassiDoc = IniFile.GetBoolValue("SetUp", "EsportaIncassiDoc", True)
        ' The default depends on gPersonalizzazione, so TipoPers must be read first; one specific
        ' personalization value turns the default off.
        gFiltraArtCarico = IniFile.GetBoolValue("SetUp", "FiltraArtCarico", (gPersonalizzazione <> "BELVOLIA"))
        gGestioneMagazzino = IniFile.GetBoolValue("SetUp", "GestioneMagazzino", False)
        gGestioneBollaXE = IniFile.GetValue("SetUp", "GestioneBollaXE", CInt(gBollaXE.NO), )

        ' SetDefaultTipiDocumenti, called from here, reads gTerminaleComodato and
        ' gGestioneMagazzino, and the default strings use gNumeroCopie. All three must be loaded
        ' before this line.
        LeggiTipiDocumentiFromINI(IniFile)

        gDatiClienteNUOVO = IniFile.GetValue("ClienteNuovo", "DatiAnagrafici", 1S, )
        gPromoClienteNUOVO = IniFile.GetBoolValue("ClienteNuovo", "PromoAbilitate", True)
        gTipoRataClienteNUOVO = IniFile.GetValue("ClienteNuovo", "TipoRataPag", "02", )

        gUsaRitardo = IniFile.GetValue("Stampa", "UsaRitardo", 0S, )
        gCambiaStampante = IniFile.GetBoolValue("Stampa", "CambiaStampante", False)
        gPinStampante = IniFile.GetValue("Stampa", "PinStampante", "", )
        If gPinStampante = "" Then gPinStampante = "1"

        'PARAMETRI TIPO STAMPANTE
        gPortaCom = IniFile.GetValue("Stampa", "PortaCom", "", )
        ' A colon is appended to the port name, so "COM1" becomes "COM1:" and an empty value gives
        ' ":".
        gPortaCom &= ":"
        gPortaComBaud = IniFile.GetValue("Stampa", "PortaComBaud", "", )
        gPortaComParity = IniFile.GetValue("Stampa", "PortaComParity", 0, )
        gPortaComByteSize = IniFile.GetValue("Stampa", "PortaComByteSize", 8, )
        gPortaComStopBit = IniFile.GetValue("Stampa", "PortaComStopBit", 1, )
        gPortaComRThreshold = IniFile.GetValue("Stampa", "PortaComRThreshold", 8, )

        ' The default is the position of the third printer type. The Select gives each listed type
        ' its page, body and footer lengths; a type not listed keeps the values the fields already
        ' hold, which are zero on the first load.
        gTipoStampa = IniFile.GetValue("Stampa", "TipoStampa", CInt(gSTAMPANTE.DACOM), )
        gBTPrinterGV = IniFile.GetValue("Stampa", "BTPrinterGV", "", )
        gBTPrinterFG = IniFile.GetValue("Stampa", "BTPrinterFG", "", )
        gBTPrinterAttiva = gBTPrinterGV
        Select Case gTipoStampa
            Case gSTAMPANTE.Intermec
                gLungPAGINA = 0S
                gLungCORPO = 19S
                gPiePAGINA = 11S
            Case gSTAMPANTE.RW420
                gLungPAGINA = 0S
                gLungCORPO = 0S
                gPiePAGINA = 0S
            Case gSTAMPANTE.DACOM
                gLungPAGINA = 48S
                gLungCORPO = 16S
                gPiePAGINA = 0S
                gLungCORPOXE = 26S
            Case gSTAMPANTE.Custom_SPrint
                gLungPAGINA = 0S
                gLungCORPO = 0S
                gPiePAGINA = 0S
            Case gSTAMPANTE.Krell_KI_80
                gLungPAGINA = 48S
                gLungCORPO = 16S
                gLungCORPOXE = 26S
                gPiePAGINA = 0S
        End Select
        ' INI overrides that default to the per-printer values just chosen; for example, a
        ' third-type printer with no keys keeps 48 and 16.
        gLungCORPO = IniFile.GetValue("Stampa", "LungCORPO", gLungCORPO, )
        gLungCORPOXE = IniFile.GetValue("Stampa", "LungCORPOXE", gLungCORPOXE, )
        gLungPAGINA = IniFile.GetValue("Stampa", "LungPAGINA", gLungPAGINA, )
        gPiePAGINA = IniFile.GetValue("Stampa", "PiePAGINA", gPiePAGINA, )

        gPathLayout = IniFile.GetValue("Stampa", "PathLayout", "%SC%", )
        gStampaSaldoCliente = IniFile.GetValue("Stampa", "StampaSaldoCliente", 2S, )
        gStampaIncassi = IniFile.GetValue("Stampa", "StampaIncassi", 1S, )

        gStampeRiepilogo(0).Nome = "GIACENZE ARTICOLI"
        ' Names are fixed by slot, and the flags read below are applied by slot too, so the two
        ' lists must stay aligned.
        gStampeRiepilogo(1).Nome = "CLIENTI VISITATI"
        gStampeRiepilogo(2).Nome = "RIEPILOGO VISITE"
        gStampeRiepilogo(3).Nome = "DOCUMENTI INCASSATI"
        gStampeRiepilogo(4).Nome = "DOCUMENTI NON INCASSATI"
        gStampeRiepilogo(5).Nome = "INCASSI SU SOSPESI"
        gStampeRiepilogo(6).Nome = "TOTALIZZAZIONI CONTABILI"
        gStampeRiepilogo(7).Nome = "DISTINTA INCASSI"
        gStampeRiepilogo(8).Nome = "NOTA SPESE E DIST. VERS."
        gStampeRiepilogo(9).Nome = "DISTINTA ASSEGNI"
        gStampeRiepilogo(10).Nome = "DOCUMENTI EMESSI"
        gStampeRiepilogo(11).Nome = "ARTICOLI A PESO"
        gStampeRiepilogo(12).Nome = "MESSAGGI CLIENTI"
        gStampeRiepilogo(13).Nome = "RESI NON VENDIBILI"
        gStampeRiepilogo(14).Nome = "GIACENZE NEGATIVE"
        gStampeRiepilogo(15).Nome = "PREZZI VARIATI"
        gStampeRiepilogo(16).Nome = "DDT VALORIZZATI"

        ' Each key holds three flag characters for Abilitata, Obbligatoria and Selezionata, where
        ' any character other than "0" means True; key ix fills slot ix - 1. Short values are
        ' padded and saved: "0" becomes "001" (not enabled, not required, selected) and "10"
        ' becomes "101".
        For ix = 1 To 17
            sGestione = IniFile.GetValue("Stampa", "StampaRiepilogo" & ix.ToString, "101", )
            If sGestione.Length = 1 Then
                sGestione = IniFile.SetStringValue("Stampa", "StampaRiepilogo" & ix.ToString, sGestione & "01")
            End If
            If sGestione.Length = 2 Then
                sGestione = IniFile.SetStringValue("Stampa", "StampaRiepilogo" & ix.ToString, sGestione & "1")
            End If
            gStampeRiepilogo(ix - 1).Abilitata = (sGestione.Substring(0, 1) <> "0")
            gStampeRiepilogo(ix - 1).Obbligatoria = (sGestione.Substring(1, 1) <> "0")
            gStampeRiepilogo(ix - 1).Selezionata = (sGestione.Substring(2, 1) <> "0")
        Next

        ' Saving happens only after all the write-backs above; the folders below are built from
        ' values already read.
        IniFile.Update(False)
        IniFile.Dispose()

        'IMPOSTAZIONE DI TUTTI GLI HOME DIRECTORY COSI' COME DA INI

        'IMPOSTAZIONI HOMEDIRECTORY
        gDatabasePath = gDatabasePath.Replace("%SC%", gPath)
        ' Each path is expanded from both placeholders and its folder created; for example,
        ' "%SC%\Layout" with a card as gPath becomes "\Storage Card\Layout".
        gDatabasePath = gDatabasePath.Replace("%AP%", gAppPath)
        If Not System.IO.Directory.Exists(gDatabasePath) Then System.IO.Directory.CreateDirectory(gDatabasePath)

        gImportPath = gImportPath.Replace("%SC%", gPath)
        gImportPath = gImportPath.Replace("%AP%", gAppPath)
        If Not System.IO.Directory.Exists(gImportPath) Then System.IO.Directory.CreateDirectory(gImportPath)

        gExportPath = gExportPath.Replace("%SC%", gPath)
        gExportPath = gExportPath.Replace("%AP%", gAppPath)
        If Not System.IO.Directory.Exists(gExportPath) Then System.IO.Directory.CreateDirectory(gExportPath)

        gBackUpPath = gBackUpPath.Replace("%SC%", gPath)
        gBackUpPath = gBackUpPath.Replace("%AP%", gAppPath)
        If Not System.IO.Directory.Exists(gBackUpPath) Then System.IO.Directory.CreateDirectory(gBackUpPath)

        gPathLayout = gPathLayout.Replace("%SC%", gPath)
        gPathLayout = gPathLayout.Replace("%AP%", gAppPath)
        If Not System.IO.Directory.Exists(gPathLayout) Then System.IO.Directory.CreateDirectory(gPathLayout)

        gDatabaseFile = System.IO.Path.Combine(gDatabasePath, sDatabaseFile)
        gConnStr = "Data source=" & gDatabaseFile & "; SSCE:Database Password=" & sPassword 'SSCE35
        ' Implicit string-to-number conversion: "000" gives 0, and a non-numeric code throws,
        ' which AttivazioneAmbiente reports as a wrong INI.
        gAgente = gCodAgente

        gRicercaArticoliDefault = gRicercaArticoliDefault.ToUpper
        gRicercaClientiDefault = gRicercaClientiDefault.ToUpper
        ' Values above 3 are capped, so "5V" gives 3.
        If gGestioneSconti > 3 Then
            gGestioneSconti = 3
        End If

        If gGestioneBollaXE = gBollaXE.NO Then
            gNomeCampo_FiltroArtCaricati = "QtaIniziale"
        Else
            gNomeCampo_FiltroArtCaricati = "QtaDisponibile"
        End If

    End Sub

    ''' <summary>
    ''' For each of the 14 types, builds a default string from the current defaults and reads the
    ''' key "TipoDocumento" plus the letter, e.g. "TipoDocumentoB". Positions 1 to 9 hold Abilitato,
    ''' GestionePagamenti, DocumentoDiDefault, AbilitatoNuovoCliente, TipoValorizzazione,
    ''' GestioneIVA, SoloArtCaricati, RaggruppaCausali and NumeroCopie. With gNumeroCopie 0, the
    ''' first default is "1110S1100".
    ''' </summary>
    Friend Sub LeggiTipiDocumentiFromINI(ByRef INIFile As clINIFile)
        Dim ix As Integer

        ' Defaults are rebuilt on each call, so INI values apply over fresh defaults rather than
        ' over the previous read. The exceptions are RaggruppaCausali and NumeroCopie, which
        ' SetDefaultTipiDocumenti does not set.
        SetDefaultTipiDocumenti()
        For ix = 0 To 13
            Dim DvrVal As String = StringBoolean(gTipoDocumento(ix).Abilitato) & _
                                    StringBoolean(gTipoDocumento(ix).GestionePagamenti) & _
                                    StringBoolean(gTipoDocumento(ix).DocumentoDiDefault) & _
                                    StringBoolean(gTipoDocumento(ix).AbilitatoNuovoCliente) & _
                                    CStr(gTipoDocumento(ix).TipoValorizzazione) & _
                                    StringBoolean(gTipoDocumento(ix).GestioneIVA) & _
                                    StringBoolean(gTipoDocumento(ix).SoloArtCaricati) & _
                                    StringBoolean(gTipoDocumento(ix).RaggruppaCausali) & _
                                    CStr(gNumeroCopie)
            Dim Chiave As String = "TipoDocumento" & gTipoDocumento(ix).Sigla
            Dim TipiDoc As String = INIFile.GetValue("SetUp", Chiave, DvrVal, )
            ' A stored value shorter than 9 characters is completed with the tail of the default
            ' string and saved back. Example: a stored "10" becomes "10" & "10S1100" =
            ' "1010S1100".
            If TipiDoc.Length < 9 Then TipiDoc = INIFile.SetStringValue("SetUp", Chiave, TipiDoc & DvrVal.Substring(TipiDoc.Length()))
            ' Every flag is True for any character other than "0".
            gTipoDocumento(ix).Abilitato = (TipiDoc.Substring(0, 1) <> "0")
            gTipoDocumento(ix).GestionePagamenti = (TipiDoc.Substring(1, 1) <> "0")
            gTipoDocumento(ix).DocumentoDiDefault = (TipiDoc.Substring(2, 1) <> "0")
            gTipoDocumento(ix).AbilitatoNuovoCliente = (TipiDoc.Substring(3, 1) <> "0")
            gTipoDocumento(ix).TipoValorizzazione = CChar(TipiDoc.Substring(4, 1))
            gTipoDocumento(ix).GestioneIVA = (TipiDoc.Substring(5, 1) <> "0")
            gTipoDocumento(ix).SoloArtCaricati = (TipiDoc.Substring(6, 1) <> "0")
            gTipoDocumento(ix).RaggruppaCausali = (TipiDoc.Substring(7, 1) <> "0")
            ' Only the ninth character is read. A gNumeroCopie of 12 gives a ten-character default
            ' of which only "1" is used, and a non-digit makes CShort throw.
            gTipoDocumento(ix).NumeroCopie = CShort(TipiDoc.Substring(8, 1))
        Next
    End Sub

    ''' <summary>
    ''' Sets built-in values for all 14 types. The descriptions of two DDT types depend on
    ''' gTerminaleComodato, and the three warehouse types other than reorder are enabled only when
    ''' gGestioneMagazzino is set, so both flags must be read before this runs.
    ''' </summary>
    Friend Sub SetDefaultTipiDocumenti()
        'DOCUMENTI DI VENDITA
        gTipoDocumento(gTD.BollaIVATA).Sigla = "B"
        gTipoDocumento(gTD.BollaIVATA).Descrizione = "DDT Vendita Ivato"
        gTipoDocumento(gTD.BollaIVATA).TipoNumerazione = "1"
        gTipoDocumento(gTD.BollaIVATA).Abilitato = True
        gTipoDocumento(gTD.BollaIVATA).AbilitatoNuovoCliente = False
        gTipoDocumento(gTD.BollaIVATA).GestionePagamenti = True
        gTipoDocumento(gTD.BollaIVATA).DocumentoDiDefault = True
        gTipoDocumento(gTD.BollaIVATA).TipoValorizzazione = "S"
        gTipoDocumento(gTD.BollaIVATA).GestioneIVA = True
        gTipoDocumento(gTD.BollaIVATA).SoloArtCaricati = True

        gTipoDocumento(gTD.BollaNonIVATA).Sigla = "E"
        If gTerminaleComodato Then
            gTipoDocumento(gTD.BollaNonIVATA).Descrizione = "DDT Ritiro"
        Else
            gTipoDocumento(gTD.BollaNonIVATA).Descrizione = "DDT nome/conto"
        End If

        gTipoDocumento(gTD.BollaNonIVATA).TipoNumerazione = "1"
        gTipoDocumento(gTD.BollaNonIVATA).Abilitato = False
        gTipoDocumento(gTD.BollaNonIVATA).AbilitatoNuovoCliente = False
        gTipoDocumento(gTD.BollaNonIVATA).GestionePagamenti = False
        gTipoDocumento(gTD.BollaNonIVATA).DocumentoDiDefault = False
        gTipoDocumento(gTD.BollaNonIVATA).TipoValorizzazione = "M"
        gTipoDocumento(gTD.BollaNonIVATA).GestioneIVA = False
        gTipoDocumento(gTD.BollaNonIVATA).SoloArtCaricati = True

        gTipoDocumento(gTD.BOLLAQTA).Sigla = "S"
        If gTerminaleComodato Then
            gTipoDocumento(gTD.BOLLAQTA).Descrizione = "DDT consegna"
        Else
            gTipoDocumento(gTD.BOLLAQTA).Descrizione = "DDT senza prezzi"
        End If
        gTipoDocumento(gTD.BOLLAQTA).TipoNumerazione = "1"
        gTipoDocumento(gTD.BOLLAQTA).Abilitato = True
        gTipoDocumento(gTD.BOLLAQTA).AbilitatoNuovoCliente = True
        gTipoDocumento(gTD.BOLLAQTA).GestionePagamenti = False
        gTipoDocumento(gTD.BOLLAQTA).DocumentoDiDefault = False
        gTipoDocumento(gTD.BOLLAQTA).TipoValorizzazione = "M"
        gTipoDocumento(gTD.BOLLAQTA).GestioneIVA = False
        gTipoDocumento(gTD.BOLLAQTA).SoloArtCaricati = True

        gTipoDocumento(gTD.FATTURA).Sigla = "F"
        gTipoDocumento(gTD.FATTURA).Descrizione = "Fattura"
        gTipoDocumento(gTD.FATTURA).TipoNumerazione = "1"
        gTipoDocumento(gTD.FATTURA).Abilitato = True
        gTipoDocumento(gTD.FATTURA).AbilitatoNuovoCliente = True
        gTipoDocumento(gTD.FATTURA).GestionePagamenti = True
        gTipoDocumento(gTD.FATTURA).DocumentoDiDefault = False
        gTipoDocumento(gTD.FATTURA).TipoValorizzazione = "S"
        gTipoDocumento(gTD.FATTURA).GestioneIVA = True
        gTipoDocumento(gTD.FATTURA).SoloArtCaricati = True

        gTipoDocumento(gTD.ResoVENDIBILE).Sigla = "R"
        gTipoDocumento(gTD.ResoVENDIBILE).Descrizione = "DDT di Reso Vendibile"
        gTipoDocumento(gTD.ResoVENDIBILE).TipoNumerazione = "1"
        gTipoDocumento(gTD.ResoVENDIBILE).Abilitato = True
        gTipoDocumento(gTD.ResoVENDIBILE).AbilitatoNuovoCliente = False
        gTipoDocumento(gTD.ResoVENDIBILE).GestionePagamenti = False
        gTipoDocumento(gTD.ResoVENDIBILE).DocumentoDiDefault = False
        gTipoDocumento(gTD.ResoVENDIBILE).TipoValorizzazione = "M"
        gTipoDocumento(gTD.ResoVENDIBILE).GestioneIVA = False
        gTipoDocumento(gTD.ResoVENDIBILE).SoloArtCaricati = False

        gTipoDocumento(gTD.ORDINE).Sigla = "O"
        gTipoDocumento(gTD.ORDINE).Descrizione = "Ordine"
        gTipoDocumento(gTD.ORDINE).TipoNumerazione = "1"
        gTipoDocumento(gTD.ORDINE).Abilitato = True
        gTipoDocumento(gTD.ORDINE).AbilitatoNuovoCliente = True
        gTipoDocumento(gTD.ORDINE).GestionePagamenti = False
        gTipoDocumento(gTD.ORDINE).DocumentoDiDefault = False
        gTipoDocumento(gTD.ORDINE).TipoValorizzazione = "S"
        gTipoDocumento(gTD.ORDINE).GestioneIVA = True
        gTipoDocumento(gTD.ORDINE).SoloArtCaricati = False

        gTipoDocumento(gTD.ORDINE_DIFFERITO).Sigla = "D"
        gTipoDocumento(gTD.ORDINE_DIFFERITO).Descrizione = "Ordine di Consegna"
        gTipoDocumento(gTD.ORDINE_DIFFERITO).TipoNumerazione = "1"
        gTipoDocumento(gTD.ORDINE_DIFFERITO).Abilitato = True
        gTipoDocumento(gTD.ORDINE_DIFFERITO).AbilitatoNuovoCliente = True
        gTipoDocumento(gTD.ORDINE_DIFFERITO).GestionePagamenti = False
        gTipoDocumento(gTD.ORDINE_DIFFERITO).DocumentoDiDefault = False
        gTipoDocumento(gTD.ORDINE_DIFFERITO).TipoValorizzazione = "S"
        gTipoDocumento(gTD.ORDINE_DIFFERITO).GestioneIVA = True
        gTipoDocumento(gTD.ORDINE_DIFFERITO).SoloArtCaricati = False

        gTipoDocumento(gTD.PREORDINE).Sigla = "P"
        gTipoDocumento(gTD.PREORDINE).Descrizione = "Preordine"
        gTipoDocumento(gTD.PREORDINE).TipoNumerazione = "2"
        gTipoDocumento(gTD.PREORDINE).Abilitato = False
        gTipoDocumento(gTD.PREORDINE).AbilitatoNuovoCliente = True
        gTipoDocumento(gTD.PREORDINE).GestionePagamenti = False
        gTipoDocumento(gTD.PREORDINE).DocumentoDiDefault = False
        gTipoDocumento(gTD.PREORDINE).TipoValorizzazione = "M"
        gTipoDocumento(gTD.PREORDINE).GestioneIVA = False
        gTipoDocumento(gTD.PREORDINE).SoloArtCaricati = False

        gTipoDocumento(gTD.NOTA_ACCREDITO).Sigla = "N"
        gTipoDocumento(gTD.NOTA_ACCREDITO).Descrizione = "Nota Accredito"
        gTipoDocumento(gTD.NOTA_ACCREDITO).TipoNumerazione = "1"
        gTipoDocumento(gTD.NOTA_ACCREDITO).Abilitato = True
        gTipoDocumento(gTD.NOTA_ACCREDITO).AbilitatoNuovoCliente = False
        gTipoDocumento(gTD.NOTA_ACCREDITO).GestionePagamenti = True
        gTipoDocumento(gTD.NOTA_ACCREDITO).DocumentoDiDefault = False
        gTipoDocumento(gTD.NOTA_ACCREDITO).TipoValorizzazione = "S"
        gTipoDocumento(gTD.NOTA_ACCREDITO).GestioneIVA = True
        gTipoDocumento(gTD.NOTA_ACCREDITO).SoloArtCaricati = False

        gTipoDocumento(gTD.CONTO_VISIONE).Sigla = "V"
        gTipoDocumento(gTD.CONTO_VISIONE).Descrizione = "Conto Visione"
        gTipoDocumento(gTD.CONTO_VISIONE).TipoNumerazione = "6"
        gTipoDocumento(gTD.CONTO_VISIONE).Abilitato = False
        gTipoDocumento(gTD.CONTO_VISIONE).AbilitatoNuovoCliente = False
        gTipoDocumento(gTD.CONTO_VISIONE).GestionePagamenti = False
        gTipoDocumento(gTD.CONTO_VISIONE).DocumentoDiDefault = False
        gTipoDocumento(gTD.CONTO_VISIONE).TipoValorizzazione = "S"
        gTipoDocumento(gTD.CONTO_VISIONE).GestioneIVA = False
        gTipoDocumento(gTD.CONTO_VISIONE).SoloArtCaricati = False

        'DOCUMENTI DI MAGAZZINO
        gTipoDocumento(gTD.RIORDINO).Sigla = "C"
        gTipoDocumento(gTD.RIORDINO).Descrizione = "Riordino Merce"
        gTipoDocumento(gTD.RIORDINO).TipoNumerazione = "3"
        gTipoDocumento(gTD.RIORDINO).Abilitato = True
        gTipoDocumento(gTD.RIORDINO).AbilitatoNuovoCliente = False
        gTipoDocumento(gTD.RIORDINO).GestionePagamenti = False
        gTipoDocumento(gTD.RIORDINO).DocumentoDiDefault = False
        gTipoDocumento(gTD.RIORDINO).TipoValorizzazione = "M"
        gTipoDocumento(gTD.RIORDINO).GestioneIVA = False
        gTipoDocumento(gTD.RIORDINO).SoloArtCaricati = False

        gTipoDocumento(gTD.INTEGRAZIONE_CARICO).Sigla = "X"
        gTipoDocumento(gTD.INTEGRAZIONE_CARICO).Descrizione = "Integrazione"
        gTipoDocumento(gTD.INTEGRAZIONE_CARICO).TipoNumerazione = "4"
        gTipoDocumento(gTD.INTEGRAZIONE_CARICO).Abilitato = gGestioneMagazzino
        gTipoDocumento(gTD.INTEGRAZIONE_CARICO).AbilitatoNuovoCliente = False
        gTipoDocumento(gTD.INTEGRAZIONE_CARICO).GestionePagamenti = False
        gTipoDocumento(gTD.INTEGRAZIONE_CARICO).DocumentoDiDefault = False
        gTipoDocumento(gTD.INTEGRAZIONE_CARICO).TipoValorizzazione = "M"
        gTipoDocumento(gTD.INTEGRAZIONE_CARICO).GestioneIVA = False
        gTipoDocumento(gTD.INTEGRAZIONE_CARICO).SoloArtCaricati = False

        gTipoDocumento(gTD.MOVIMENTO_MERCE).Sigla = "M"
        gTipoDocumento(gTD.MOVIMENTO_MERCE).Descrizione = "Movimento Merce"
        gTipoDocumento(gTD.MOVIMENTO_MERCE).TipoNumerazione = "5"
        gTipoDocumento(gTD.MOVIMENTO_MERCE).Abilitato = gGestioneMagazzino
        gTipoDocumento(gTD.MOVIMENTO_MERCE).AbilitatoNuovoCliente = False
        gTipoDocumento(gTD.MOVIMENTO_MERCE).GestionePagamenti = False
        gTipoDocumento(gTD.MOVIMENTO_MERCE).DocumentoDiDefault = False
        gTipoDocumento(gTD.MOVIMENTO_MERCE).TipoValorizzazione = "M"
        gTipoDocumento(gTD.MOVIMENTO_MERCE).GestioneIVA = False
        gTipoDocumento(gTD.MOVIMENTO_MERCE).SoloArtCaricati = False

        gTipoDocumento(gTD.INVENTARIO).Sigla = "G"
        gTipoDocumento(gTD.INVENTARIO).Descrizione = "Rettifiche di Inventario"
        gTipoDocumento(gTD.INVENTARIO).TipoNumerazione = "5"
        gTipoDocumento(gTD.INVENTARIO).Abilitato = gGestioneMagazzino
        gTipoDocumento(gTD.INVENTARIO).AbilitatoNuovoCliente = False
        gTipoDocumento(gTD.INVENTARIO).GestionePagamenti = False
        gTipoDocumento(gTD.INVENTARIO).DocumentoDiDefault = False
        gTipoDocumento(gTD.INVENTARIO).TipoValorizzazione = "M"
        gTipoDocumento(gTD.INVENTARIO).GestioneIVA = False
        gTipoDocumento(gTD.INVENTARIO).SoloArtCaricati = False

    End Sub

    ''' <summary>
    ''' Reopens the INI and reloads the document types over fresh defaults, then disposes the file;
    ''' no save is requested here.
    ''' </summary>
    Friend Sub GetTipiDocumentiFromINI()
        Dim MyIniFile As clINIFile

        MyIniFile = New clINIFile(gFileIni)

        Call LeggiTipiDocumentiFromINI(MyIniFile)

        If Not MyIniFile Is Nothing Then
            MyIniFile.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Overrides the types from the TipiDocumento table on the open gConn. The first row read
    ''' disables every type; each row then enables the type whose Sigla equals its TipoDocumento and
    ''' copies its fields. A type without a row therefore ends disabled, and an empty table leaves
    ''' the INI settings in place. Null columns take the fallback given to ChkNull, and Descrizione,
    ''' SoloArtCaricati, RaggruppaCausali and NumeroCopie are never changed here.
    ''' </summary>
    Friend Sub GetTipiDocumentiFromDB()
        Dim ix As Integer
        Dim Cmd As SqlCeCommand
        Dim Reader As SqlCeDataReader
        Dim Prima As Boolean = True

        Cmd = gConn.CreateCommand
        Cmd.CommandText = "SELECT * FROM TipiDocumento"
        Cmd.CommandType = CommandType.Text

        Reader = Cmd.ExecuteReader()

        While Reader.Read
            If Prima Then
                Prima = False
                For ix = 0 To 13
                    gTipoDocumento(ix).Abilitato = False
                    gTipoDocumento(ix).AbilitatoNuovoCliente = False
                    gTipoDocumento(ix).DocumentoDiDefault = False
                Next
            End If

            For ix = 0 To 13
                ' Each row is compared with all 14 letters, so when a letter repeats in the table,
                ' the last row wins.
                If Reader.Item("TipoDocumento") = gTipoDocumento(ix).Sigla Then
                    gTipoDocumento(ix).TipoNumerazione = CChar(ChkNull(Reader.Item("TipoNumerazione"), "1"))
                    gTipoDocumento(ix).Abilitato = True
                    gTipoDocumento(ix).AbilitatoNuovoCliente = ChkNull(Reader.Item("ClienteNuovo"), False)
                    gTipoDocumento(ix).GestionePagamenti = ChkNull(Reader.Item("GestionePagamenti"), False)
                    gTipoDocumento(ix).DocumentoDiDefault = ChkNull(Reader.Item("TipoDefault"), False)
                    gTipoDocumento(ix).TipoValorizzazione = CChar(ChkNull(Reader.Item("TipoValorizzazione"), "S"))
                    gTipoDocumento(ix).GestioneIVA = ChkNull(Reader.Item("GestioneIVA"), True)
                End If
            Next
        End While

        Reader.Close()
        Cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Returns Descrizione when it is not blank. Otherwise it returns the description of the type
    ''' whose letter equals the trimmed Tipo; for example, (DBNull, "F") gives "Fattura". With no
    ''' matching letter the blank value comes back unchanged, and any exception is shown and gives
    ''' "".
    ''' </summary>
    Friend Function ChkNullDesDoc(ByVal Descrizione As Object, ByVal Tipo As String) As String
        Dim d As String
        Try
            d = ChkNull(Descrizione, "")
            If d.Trim = "" Then
                Dim i As Integer
                For i = 0 To 13
                    If ChkNull(Tipo, "").Trim = gTipoDocumento(i).Sigla Then
                        d = gTipoDocumento(i).Descrizione
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            d = ""
        Finally
            ChkNullDesDoc = d
        End Try
    End Function

    ''' <summary>
    ''' Chains one "&lt;&gt;" test per warehouse type with AND. With the default letters, field "T"
    ''' gives "T &lt;&gt; 'C' AND T &lt;&gt; 'X' AND T &lt;&gt; 'M' AND T &lt;&gt; 'G'".
    ''' </summary>
    Public Function sql_EscludiDocumentiMagazzino(ByVal NomeCampo As String) As String
        Dim s As String = ""

        For i As Short = gTD.FirstTDMag To gTD.LastTDMag
            If s <> "" Then s = s & " AND "
            s = s & NomeCampo & " <> '" & gTipoDocumento(i).Sigla & "'"
        Next

        Return s
    End Function

    ''' <summary>
    ''' Three tests joined with AND that exclude the order, deferred order and preorder letters.
    ''' </summary>
    Public Function sql_EscludiDocumentiOrdine(ByVal NomeCampo As String) As String
        Return _
            NomeCampo & " <> '" & gTipoDocumento(gTD.ORDINE).Sigla & "' AND " & _
            NomeCampo & " <> '" & gTipoDocumento(gTD.ORDINE_DIFFERITO).Sigla & "' AND " & _
            NomeCampo & " <> '" & gTipoDocumento(gTD.PREORDINE).Sigla & "'"
    End Function

    ''' <summary>
    ''' The three tests are joined by OR without outer parentheses, so a caller adding conditions
    ''' with AND must wrap this text in parentheses.
    ''' </summary>
    Public Function sql_SoloOrdini(ByVal NomeCampo As String) As String
        Return _
            NomeCampo & " = '" & gTipoDocumento(gTD.ORDINE).Sigla & "' OR " & _
            NomeCampo & " = '" & gTipoDocumento(gTD.ORDINE_DIFFERITO).Sigla & "' OR " & _
            NomeCampo & " = '" & gTipoDocumento(gTD.PREORDINE).Sigla & "'"
    End Function

    ''' <summary>
    ''' Excludes the warehouse types, the three order types and the reso vendibile letter; with the
    ''' defaults only B, E, S, F, N and V pass.
    ''' </summary>
    Public Function sql_SoloDocVendita(ByVal NomeCampo As String) As String
        Dim s As String
        s = sql_EscludiDocumentiMagazzino(NomeCampo)
        If s <> "" Then s = s & " AND "
        s = s & sql_EscludiDocumentiOrdine(NomeCampo)
        If s <> "" Then s = s & " AND "
        s = s & NomeCampo & " <> '" & gTipoDocumento(gTD.ResoVENDIBILE).Sigla & "'"

        Return s
    End Function

    ''' <summary>
    ''' Fills slots 1 to 10 of gCausaleRiga. Sales, gifts, goods discounts, ResoV and truck
    ''' unloading lower stock (-1); reso vendibile and truck loading raise it (1); the rest are
    ''' neutral (0). ResoVendibile and ResoV share DesTipoRiga "R" with opposite signs, so that
    ''' character alone does not identify the reason.
    ''' </summary>
    Private Sub SetCausaliRiga()
        With gCausaleRiga(gCausale.Vendita)
            .TipoRiga = "1"c
            .DesTipoRiga = "V"c
            .Movimento = -1S
        End With
        With gCausaleRiga(gCausale.Omaggio)
            .TipoRiga = "2"c
            .DesTipoRiga = "O"c
            .Movimento = -1S
        End With
        With gCausaleRiga(gCausale.ScontoMerce)
            .TipoRiga = "3"c
            .DesTipoRiga = "M"c
            .Movimento = -1S
        End With
        With gCausaleRiga(gCausale.ResoVendibile)
            .TipoRiga = "4"c
            .DesTipoRiga = "R"c
            .Movimento = 1S
        End With
        With gCausaleRiga(gCausale.ResoNonVendibile)
            .TipoRiga = "5"c
            .DesTipoRiga = "N"c
            .Movimento = 0S
        End With
        With gCausaleRiga(gCausale.ResoV)
            .TipoRiga = "6"c
            .DesTipoRiga = "R"c
            .Movimento = -1S
        End With
        With gCausaleRiga(gCausale.CaricoCamion)
            .TipoRiga = "7"c
            .DesTipoRiga = "C"c
            .Movimento = 1S
        End With
        With gCausaleRiga(gCausale.ScaricoCamion)
            .TipoRiga = "8"c
            .DesTipoRiga = "D"c
            .Movimento = -1S
        End With
        With gCausaleRiga(gCausale.RettificaGiacenza)
            .TipoRiga = "9"c
            .DesTipoRiga = "I"c
            .Movimento = 0S
        End With
        With gCausaleRiga(gCausale.CausaleNeutra)
            .TipoRiga = "A"c
            .DesTipoRiga = "0"c
            .Movimento = 0S
        End With
    End Sub

    ''' <summary>
    ''' Reads TipoGestione for agent gAgente from the Agenti table. With no row, gTipoGestione keeps
    ''' its INI value, and a null gives "T". gForceRXAfterTX, derived from it when the INI was read,
    ''' is not recomputed.
    ''' </summary>
    Friend Sub GetTipoGestioneFromDB()
        Dim Cmd As SqlCeCommand
        Dim Reader As SqlCeDataReader

        Cmd = gConn.CreateCommand
        Cmd.CommandText = "SELECT TipoGestione FROM Agenti WHERE Agente = " & gAgente
        Cmd.CommandType = CommandType.Text

        Reader = Cmd.ExecuteReader()
        If Reader.Read Then
            gTipoGestione = ChkNull(Reader.Item("TipoGestione"), "T")
        End If

        Reader.Close()
        Cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Prepares the flags file and loads its values into the module fields. When the file is
    ''' missing and the INI was recovered from another folder, that folder's flags file is moved
    ''' next to the new INI. If the file still does not exist, it is written from the current field
    ''' values, so the read that follows returns those values.
    ''' </summary>
    Private Sub Check_FileFlags(ByVal PathRecuperoINI As String, Optional ByVal AzzeraFlags As Boolean = True)

        Dim MyIniFile As clINIFile
        Dim UnFlagString As String
        If Not System.IO.File.Exists(gFileFlags) AndAlso PathRecuperoINI <> "" Then
            Dim FlagsName As String = System.IO.Path.GetFileName(gFileFlags)
            Dim OldFlagPath As String = System.IO.Path.Combine(PathRecuperoINI, FlagsName)
            If System.IO.File.Exists(OldFlagPath) Then System.IO.File.Move(OldFlagPath, gFileFlags)
        End If

        ' Startup passes True so missing keys read as zero or empty. The recovery in
        ' Aggiorna_Flags passes False to rewrite the file from the fields still in memory.
        If (AzzeraFlags) Then
            gTipoUltimoDoc = ""
            gNumeroUltimoDoc = 0
            gDataUltimoDoc = ""
            gInizioGiorno = False
            gFineGiorno = False
            gEseguitaTX = False
            gBollaXEIniziale = 0
            gUltimaBollaXE = 0
        End If
        If Not System.IO.File.Exists(gFileFlags) Then
            Dim sw As System.IO.TextWriter = System.IO.File.CreateText(gFileFlags)
            sw.WriteLine("[Flags]")
            sw.WriteLine("TipoUltimoDoc=" & gTipoUltimoDoc)
            sw.WriteLine("NumeroUltimoDoc=" & gNumeroUltimoDoc.ToString)
            sw.WriteLine("DataUltimoDoc=" & gDataUltimoDoc)
            sw.WriteLine("InizioGiorno=" & StringBoolean(gInizioGiorno))
            sw.WriteLine("FineGiorno=" & StringBoolean(gFineGiorno))
            sw.WriteLine("EseguitaTX=" & StringBoolean(gEseguitaTX))
            sw.WriteLine("BollaXEIniziale=" & gBollaXEIniziale.ToString)
            sw.WriteLine("UltimaBollaXE=" & gUltimaBollaXE.ToString)
            sw.Close()
        End If

        MyIniFile = New clINIFile(gFileFlags)

        gTipoUltimoDoc = MyIniFile.GetValue("Flags", "TipoUltimoDoc", gTipoUltimoDoc)
        ' Numeric flags come back as text and are converted only when not empty, so an empty key
        ' keeps the value already in the field.
        UnFlagString = MyIniFile.GetValue("Flags", "NumeroUltimoDoc", gNumeroUltimoDoc)
        If UnFlagString <> "" Then gNumeroUltimoDoc = Convert.ToInt32(UnFlagString)
        gDataUltimoDoc = MyIniFile.GetValue("Flags", "DataUltimoDoc", gDataUltimoDoc)
        gInizioGiorno = MyIniFile.GetValue("Flags", "InizioGiorno", gInizioGiorno, False, True)
        gFineGiorno = MyIniFile.GetValue("Flags", "FineGiorno", gFineGiorno, False, True)
        gEseguitaTX = MyIniFile.GetValue("Flags", "EseguitaTX", gEseguitaTX, False, True)
        UnFlagString = MyIniFile.GetValue("Flags", "BollaXEIniziale", gBollaXEIniziale)
        If UnFlagString <> "" Then gBollaXEIniziale = Convert.ToInt32(UnFlagString)
        UnFlagString = MyIniFile.GetValue("Flags", "UltimaBollaXE", gUltimaBollaXE)
        If UnFlagString <> "" Then gUltimaBollaXE = Convert.ToInt32(UnFlagString)

        MyIniFile.Update(False)
        MyIniFile.Dispose()
    End Sub

    ''' <summary>
    ''' Updates the fields and keys that belong to one event, then saves the file with Update(True).
    ''' On any exception it shows the event name and error, deletes the flags file and rebuilds it
    ''' through Check_FileFlags("", False), which writes the fields as they are in memory. An update
    ''' that reached the fields therefore survives even when the file write failed. Exit Sub inside
    ''' the Try still runs the Finally.
    ''' </summary>
    Friend Sub Aggiorna_Flags(ByVal Evento As AggiornaFlags, _
                              Optional ByVal Eseguito As Boolean = True, _
                              Optional ByVal TipoDoc As String = "", _
                              Optional ByVal NumDoc As Integer = 0, _
                              Optional ByVal Data As Object = Nothing)

        Dim MyIniFile As clINIFile
        Dim Tipo_Evento As String

        Dim OK As Boolean
        Try
            OK = True
            MyIniFile = New clINIFile(gFileFlags)
            Select Case Evento
                Case AggiornaFlags.Dopo_Ricrea_DB
                    ' Dopo_Ricrea_DB resets every flag except DataUltimoDoc, which only
                    ' Azzera_DataUltimoDoc clears.
                    Tipo_Evento = "Dopo creazione DB"
                    gTipoUltimoDoc = ""
                    gNumeroUltimoDoc = 0
                    gInizioGiorno = False
                    gFineGiorno = False
                    gEseguitaTX = False
                    gBollaXEIniziale = 0
                    gUltimaBollaXE = 0
                    MyIniFile.SetStringValue("Flags", "TipoUltimoDoc", gTipoUltimoDoc)
                    MyIniFile.SetStringValue("Flags", "NumeroUltimoDoc", gNumeroUltimoDoc.ToString)
                    MyIniFile.SetStringValue("Flags", "InizioGiorno", StringBoolean(gInizioGiorno))
                    MyIniFile.SetStringValue("Flags", "FineGiorno", StringBoolean(gFineGiorno))
                    MyIniFile.SetStringValue("Flags", "EseguitaTX", StringBoolean(gEseguitaTX))
                    MyIniFile.SetStringValue("Flags", "BollaXEIniziale", gBollaXEIniziale)
                    MyIniFile.SetStringValue("Flags", "UltimaBollaXE", gUltimaBollaXE)
                Case AggiornaFlags.Dopo_Salva_Doc
                    Tipo_Evento = "Dopo Salvataggio Documento"
                    gTipoUltimoDoc = TipoDoc
                    gNumeroUltimoDoc = NumDoc
                    ' Data must be convertible by CDate and is stored as "dd/MM/yyyy". Saving a
                    ' document also sets FineGiorno back to False.
                    gDataUltimoDoc = CDate(Data).ToString("dd/MM/yyyy")
                    gFineGiorno = False
                    MyIniFile.SetStringValue("Flags", "TipoUltimoDoc", gTipoUltimoDoc)
                    MyIniFile.SetStringValue("Flags", "NumeroUltimoDoc", gNumeroUltimoDoc.ToString)
                    MyIniFile.SetStringValue("Flags", "DataUltimoDoc", gDataUltimoDoc)
                    MyIniFile.SetStringValue("Flags", "FineGiorno", StringBoolean(gFineGiorno))
                Case AggiornaFlags.Dopo_Elimina_Doc
                    Tipo_Evento = "Dopo Eliminazione Documento"
                    gTipoUltimoDoc = ""
                    gNumeroUltimoDoc = 0
                    gFineGiorno = False
                    MyIniFile.SetStringValue("Flags", "TipoUltimoDoc", gTipoUltimoDoc)
                    MyIniFile.SetStringValue("Flags", "NumeroUltimoDoc", gNumeroUltimoDoc.ToString)
                    MyIniFile.SetStringValue("Flags", "FineGiorno", StringBoolean(gFineGiorno))
                Case AggiornaFlags.Dopo_Incasso
                    Tipo_Evento = "Dopo Incasso"
                    gFineGiorno = False
                    MyIniFile.SetStringValue("Flags", "FineGiorno", StringBoolean(gFineGiorno))
                Case AggiornaFlags.Inizio_Giorno
                    Tipo_Evento = "Dopo Inizio Giorno"
                    gInizioGiorno = Eseguito
                    gBollaXEIniziale = 0
                    gUltimaBollaXE = 0
                    MyIniFile.SetStringValue("Flags", "InizioGiorno", StringBoolean(gInizioGiorno))
                    MyIniFile.SetStringValue("Flags", "BollaXEIniziale", gBollaXEIniziale)
                    MyIniFile.SetStringValue("Flags", "UltimaBollaXE", gUltimaBollaXE)
                Case AggiornaFlags.Fine_Giorno
                    Tipo_Evento = "Dopo Fine Giorno"
                    gFineGiorno = Eseguito
                    MyIniFile.SetStringValue("Flags", "FineGiorno", StringBoolean(gFineGiorno))
                Case AggiornaFlags.Eseguita_TX
                    Tipo_Evento = "TX eseguita"
                    gEseguitaTX = Eseguito
                    MyIniFile.SetStringValue("Flags", "EseguitaTX", StringBoolean(gEseguitaTX))
                Case AggiornaFlags.Azzera_DataUltimoDoc
                    Tipo_Evento = "Azzera Data Ultimo Documento"
                    gDataUltimoDoc = ""
                    MyIniFile.SetStringValue("Flags", "DataUltimoDoc", gDataUltimoDoc)
                Case AggiornaFlags.Conferma_BollaXE
                    Tipo_Evento = "Conferma BollaXE"
                    ' The first confirmation after a reset records its number as both the first
                    ' and the last XE document; later ones move only the last. Confirming 15 then
                    ' 16, for example, leaves 15 and 16. Inizio_Giorno and Dopo_Ricrea_DB reset
                    ' both to 0.
                    If gBollaXEIniziale = 0 Then
                        gBollaXEIniziale = NumDoc
                        gUltimaBollaXE = NumDoc
                        MyIniFile.SetStringValue("Flags", "BollaXEIniziale", gBollaXEIniziale)
                        MyIniFile.SetStringValue("Flags", "UltimaBollaXE", gUltimaBollaXE)
                    Else
                        gUltimaBollaXE = NumDoc
                        MyIniFile.SetStringValue("Flags", "UltimaBollaXE", gUltimaBollaXE)
                    End If
            End Select
            ' Reached only when no exception occurred; the Finally still disposes the file.
            MyIniFile.Update(True)
            Exit Sub
        Catch exIO As System.IO.IOException
            OK = False
            MessageBox.Show("Aggiorna Flags " & Tipo_Evento & ". Errore: " & exIO.Message)
            Exit Sub
        Catch ex As Exception
            OK = False
            MessageBox.Show("Aggiorna Flags " & Tipo_Evento & ". Errore: " & ex.Message)
            Exit Sub
        Finally
            If Not (MyIniFile Is Nothing) Then MyIniFile.Dispose()
            If Not OK Then
                System.IO.File.Delete(gFileFlags)
                Check_FileFlags("", False)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' SELECT commands (first six characters, any case) return ExecuteScalar, with DBNull turned
    ''' into Nothing; other commands return the affected row count. A "--" after the first character
    ''' raises a plain Exception that is not caught here and reaches the caller. A SqlCeException
    ''' returns Nothing after an optional message.
    ''' </summary>
    Public Function EseguiSQL(ByVal ComandoSQL As String, Optional ByVal ShowMsg As Boolean = True) As Object
        Dim Cmd As SqlCeCommand
        Try
            Cmd = New SqlCeCommand(ComandoSQL, gConn)
            If ComandoSQL.IndexOf("--") > 0 Then
                Throw New Exception("Il comando SQL contiene un commento. Controllare. " & ComandoSQL)
            End If
            If UCase(Left(ComandoSQL, 6)) = "SELECT" Then
                EseguiSQL = Cmd.ExecuteScalar
                If IsDBNull(EseguiSQL) Then
                    EseguiSQL = Nothing
                End If
            Else
                Dim i As Integer
                i = Cmd.ExecuteNonQuery
                EseguiSQL = i
            End If
        Catch ex As SqlCeException
            If ShowMsg Then MsgBox(ex.Message)
        Finally
            If Not Cmd Is Nothing Then
                Cmd.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Risultato is set to 0 before the query runs. The function returns False for a DBNull result
    ''' or a SqlCeException. A query with no rows gives Nothing, which is not DBNull, so it returns
    ''' True with Risultato 0, because CDec(Nothing) is 0.
    ''' </summary>
    Public Function EseguiScalar(ByVal ComandoSQL As String, ByRef Risultato As Decimal, Optional ByVal ShowMsg As Boolean = True) As Boolean
        Dim oRisultato As Object = Nothing
        Dim Cmd As SqlCeCommand = Nothing
        Try
            Risultato = 0
            Cmd = New SqlCeCommand(ComandoSQL, gConn)
            oRisultato = Cmd.ExecuteScalar
            If IsDBNull(oRisultato) Then
                EseguiScalar = False
            Else
                EseguiScalar = True
                Risultato = CDec(oRisultato)
            End If
        Catch ex As SqlCeException
            If ShowMsg Then MsgBox(ex.Message)
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same flow for text. ShowMsg is required here, which keeps this overload apart from the
    ''' Decimal one. Risultato starts as "0", and a query with no rows returns True with an empty
    ''' string.
    ''' </summary>
    Public Function EseguiScalar(ByVal ComandoSQL As String, ByRef Risultato As String, ByVal ShowMsg As Boolean) As Boolean
        Dim oRisultato As Object = Nothing
        Dim Cmd As SqlCeCommand = Nothing
        Try
            Risultato = 0
            Cmd = New SqlCeCommand(ComandoSQL, gConn)
            oRisultato = Cmd.ExecuteScalar
            If IsDBNull(oRisultato) Then
                EseguiScalar = False
            Else
                EseguiScalar = True
                Risultato = Convert.ToString(oRisultato)
            End If
        Catch ex As SqlCeException
            If ShowMsg Then MsgBox(ex.Message)
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The returned reader belongs to the caller, which must close it. On a SqlCeException the
    ''' message is shown and Nothing is returned.
    ''' </summary>
    Public Function EseguiReader(ByVal ComandoSQL As String) As SqlCeDataReader
        Dim Cmd As SqlCeCommand = Nothing
        Try
            Cmd = New SqlCeCommand(ComandoSQL, gConn)
            EseguiReader = Cmd.ExecuteReader
        Catch ex As SqlCeException
            MsgBox(ex.Message)
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns a scrollable result set on gConn, or Nothing after a SqlCeException.
    ''' </summary>
    Public Function EseguiResultset(ByVal ComandoSQL As String) As SqlCeResultSet
        Dim Cmd As SqlCeCommand = Nothing
        Try
            Cmd = New SqlCeCommand(ComandoSQL, gConn)
            EseguiResultset = Cmd.ExecuteResultSet(ResultSetOptions.Scrollable)
        Catch ex As SqlCeException
            MsgBox(ex.Message)
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Fills, or adds rows to, the table named Tabella in DS through a SqlCeDataAdapter on gConn. A
    ''' SqlCeException is shown and not rethrown.
    ''' </summary>
    Public Sub FillDataSet(ByVal DS As DataSet, ByVal ComandoSQL As String, ByVal Tabella As String)
        Dim DA As SqlCeDataAdapter
        Try
            DA = New SqlCeDataAdapter("", gConn)
            DA.SelectCommand.CommandText = ComandoSQL
            DA.Fill(DS, Tabella)
        Catch ex As SqlCeException
            MsgBox(ex.Message)
        Finally
            DA.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Keeps a row when any one condition holds: the conditions are combined with OR, not AND. The
    ''' result gets the source schema through Clone and receives copies through ImportRow. A null
    ''' cell matches only isNull. Comparison operators compare the cell with the string val by late
    ''' binding. When isStr is True the pattern operators also apply, and they search the cell text
    ''' inside val, not val inside the cell.
    ''' </summary>
    Public Function filtraTbl(ByVal tbl As DataTable, ByVal condizioni() As fltrCond)
        'restituisce un datatable contenente tutte le righe di tbl che soddisfano le condizioni specificate in condizioni circa i campi indicati.
        Dim r As DataRow
        Dim newtbl As New DataTable
        newtbl = tbl.Clone
        Dim ok
        Dim c As Short

        For Each r In tbl.Rows
            ok = False
            For c = 0 To condizioni.Length - 1
                If IsDBNull(r.Item(condizioni(c).colName)) Then
                    If condizioni(c).oper = StrOp.isNull Then
                        ok = True
                    End If
                Else
                    Select Case condizioni(c).oper
                        Case StrOp.uguale
                            If r.Item(condizioni(c).colName) = condizioni(c).val Then
                                ok = True
                            End If
                        Case StrOp.maggiore
                            If r.Item(condizioni(c).colName) > condizioni(c).val Then
                                ok = True
                            End If
                        Case StrOp.magUguale
                            If r.Item(condizioni(c).colName) >= condizioni(c).val Then
                                ok = True
                            End If
                        Case StrOp.minore
                            If r.Item(condizioni(c).colName) < condizioni(c).val Then
                                ok = True
                            End If
                        Case StrOp.minUguale
                            If r.Item(condizioni(c).colName) <= condizioni(c).val Then
                                ok = True
                            End If
                        Case StrOp.diverso
                            If r.Item(condizioni(c).colName) <> condizioni(c).val Then
                                ok = True
                            End If
                    End Select
                    If condizioni(c).isStr Then
                        Select Case condizioni(c).oper
                            Case StrOp.SLike
                                ' SLike keeps the row when the cell text ends val: cell "123" and
                                ' val "ABC123" give LastIndexOf 3, which equals 6 - 3. LikeD needs
                                ' the cell text at the start of val; SLikeD accepts it anywhere in
                                ' val.
                                If r.Item(condizioni(c).colName).ToString.Length <= condizioni(c).val.Length AndAlso _
                                   condizioni(c).val.LastIndexOf(r.Item(condizioni(c).colName).ToString) = condizioni(c).val.ToString.Length - r.Item(condizioni(c).colName).ToString.Length Then
                                    ok = True
                                End If
                            Case StrOp.LikeD
                                If condizioni(c).val.IndexOf(r.Item(condizioni(c).colName).ToString) = 0 Then
                                    ok = True
                                End If
                            Case StrOp.SLikeD
                                If condizioni(c).val.IndexOf(r.Item(condizioni(c).colName).ToString) <> -1 Then
                                    ok = True
                                End If
                        End Select
                    End If
                End If
            Next
            If ok Then
                newtbl.ImportRow(r)
            End If
        Next

        Return newtbl
    End Function

    ''' <summary>
    ''' Single-condition form with the same tests; here the pattern operators apply without any
    ''' isStr switch.
    ''' </summary>
    Public Function filtraTbl(ByVal tbl As DataTable, ByVal col As String, ByVal oper As StrOp, ByVal val As String) As DataTable
        'restituisce un datatable contenente tutte le righe di tbl che soddisfano l'operazione specificata circa il campo indicato.
        Dim r As DataRow
        Dim newtbl As New DataTable
        newtbl = tbl.Clone
        Dim ok

        For Each r In tbl.Rows
            ok = False
            If IsDBNull(r.Item(col)) Then
                If oper = StrOp.isNull Then
                    ok = True
                End If
            Else
                Select Case oper
                    Case StrOp.uguale
                        If r.Item(col) = val Then
                            ok = True
                        End If
                    Case StrOp.maggiore
                        If r.Item(col) > val Then
                            ok = True
                        End If
                    Case StrOp.magUguale
                        If r.Item(col) >= val Then
                            ok = True
                        End If
                    Case StrOp.minore
                        If r.Item(col) < val Then
                            ok = True
                        End If
                    Case StrOp.minUguale
                        If r.Item(col) <= val Then
                            ok = True
                        End If
                    Case StrOp.diverso
                        If r.Item(col) <> val Then
                            ok = True
                        End If
                    Case StrOp.SLike
                        If r.Item(col).ToString.Length <= val.Length AndAlso _
                           val.LastIndexOf(r.Item(col).ToString) = val.ToString.Length - r.Item(col).ToString.Length Then
                            ok = True
                        End If
                    Case StrOp.LikeD
                        If val.IndexOf(r.Item(col).ToString) = 0 Then
                            ok = True
                        End If
                    Case StrOp.SLikeD
                        If val.IndexOf(r.Item(col).ToString) <> -1 Then
                            ok = True
                        End If
                End Select
            End If
            If ok Then
                newtbl.ImportRow(r)
            End If
        Next

        Return newtbl
    End Function

    ''' <summary>
    ''' Numeric form: compares the cell with a Double and offers no pattern tests; a null cell
    ''' matches only NumOp.isNull.
    ''' </summary>
    Public Function filtraTbl(ByVal tbl As DataTable, ByVal col As String, ByVal oper As NumOp, ByVal val As Double) As DataTable
        'restituisce un datatable contenente tutte le righe di tbl che soddisfano l'operazione specificata circa il campo indicato.
        Dim r As DataRow
        Dim newtbl As New DataTable
        newtbl = tbl.Clone
        Dim ok

        For Each r In tbl.Rows
            ok = False
            If IsDBNull(r.Item(col)) Then
                If oper = NumOp.isNull Then
                    ok = True
                End If
            Else
                Select Case oper
                    Case NumOp.uguale
                        If r.Item(col) = val Then
                            ok = True
                        End If
                    Case NumOp.maggiore
                        If r.Item(col) > val Then
                            ok = True
                        End If
                    Case NumOp.magUguale
                        If r.Item(col) >= val Then
                            ok = True
                        End If
                    Case NumOp.minore
                        If r.Item(col) < val Then
                            ok = True
                        End If
                    Case NumOp.minUguale
                        If r.Item(col) <= val Then
                            ok = True
                        End If
                    Case NumOp.diverso
                        If r.Item(col) <> val Then
                            ok = True
                        End If
                End Select
            End If
            If ok Then
                newtbl.ImportRow(r)
            End If
        Next

        Return newtbl
    End Function

    ''' <summary>
    ''' Turns a number or text into SQL decimal text. The current culture's group separators are
    ''' dropped, its decimal separator becomes ".", and extra decimals are cut, not rounded. With
    ''' "," as the decimal separator and "." as the group separator, "1.234,567" gives "1234.567"
    ''' and then "1234.56"; "5," gives "5". DBNull or an empty string gives "0".
    ''' </summary>
    Public Function SQLDoubleP(ByVal StringaSQL As Object, _
                               Optional ByVal NumeroDecimali As Integer = 2) As String
        'ritorna una stringa SQL formattata per un valore doubleprecision ivi compreso il punto separatore (se presente) e il numero massimo
        'delle decimali come specificato
        Dim sResult As String

        If IsDBNull(StringaSQL) Then
            sResult = ""
        ElseIf IsNumeric(StringaSQL) Then
            sResult = StringaSQL.ToString
        Else
            sResult = CStr(StringaSQL)
        End If

        If sResult = "" Then
            SQLDoubleP = "0"
        Else
            sResult = sResult.Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator, "")
            sResult = sResult.Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

            ' LastIndexOf takes the final dot as the decimal point. The number of characters after
            ' it picks the case: none drops the dot, 1 up to NumeroDecimali keeps the text, and
            ' more cuts it.
            Dim iPos As Short = sResult.LastIndexOf(".")

            If iPos < 0S Then
                'NON C'E' PUNTO SEPARATORE
                SQLDoubleP = sResult
            Else
                Dim iNumDec As Short = sResult.Length - iPos - 1
                Select Case iNumDec
                    Case 0S
                        SQLDoubleP = sResult.Substring(0, iPos)
                    Case 1S To NumeroDecimali
                        SQLDoubleP = sResult
                    Case Is > NumeroDecimali
                        SQLDoubleP = sResult.Substring(0, iPos + NumeroDecimali + 1)
                End Select
            End If
        End If

    End Function

    ''' <summary>
    ''' Parses day/month/year with DataReale and returns it quoted as 'yyyyMMdd', or the unquoted
    ''' NULL when parsing fails.
    ''' </summary>
    Public Function SQLDate(ByVal StrDate As String) As String
        Dim dtm As Date

        dtm = DataReale(StrDate)
        If dtm = Nothing Then
            SQLDate = "NULL"
        Else
            SQLDate = "'" & Format(dtm.Year, "0000") & Format(dtm.Month, "00") & Format(dtm.Day, "00") & "'"
        End If
    End Function

    ''' <summary>
    ''' Same parse as SQLDate. The INI language "ITALIANO" (any case) gives 'yyyy-MM-dd'; any other
    ''' language gives 'yyyyMMdd'.
    ''' </summary>
    Public Function DSDate(ByVal StrDate As String) As String
        Dim dtm As Date
        dtm = DataReale(StrDate)
        If dtm = Nothing Then
            DSDate = "NULL"
        Else
            If gLinguaSO.ToUpper = "ITALIANO" Then
                DSDate = "'" & Format(dtm.Year, "0000") & "-" & Format(dtm.Month, "00") & "-" & Format(dtm.Day, "00") & "'"
            Else
                DSDate = "'" & Format(dtm.Year, "0000") & Format(dtm.Month, "00") & Format(dtm.Day, "00") & "'"
            End If
        End If
    End Function

    ''' <summary>
    ''' -1 for True matches the Boolean values PopolaTabella writes.
    ''' </summary>
    Public Function SQLBoolean(ByVal ValBool As Boolean) As String
        If ValBool Then
            SQLBoolean = "-1"
        Else
            SQLBoolean = "0"
        End If
    End Function

    ''' <summary>
    ''' The "1"/"0" form used in the INI strings and the flags file.
    ''' </summary>
    Public Function StringBoolean(ByVal ValBool As Boolean) As String
        If ValBool Then
            StringBoolean = "1"
        Else
            StringBoolean = "0"
        End If
    End Function

    ''' <summary>
    ''' Doubles embedded quotes and wraps the text, so it's becomes 'it''s'. Only Nothing becomes
    ''' the unquoted Null.
    ''' </summary>
    Public Function DApice(ByVal Stringa As Object) As String
        If Not IsNothing(Stringa) Then
            Return "'" & Replace(CStr(Stringa), "'", "''") & "'"
        Else
            Return "Null"
        End If
    End Function

    ''' <summary>
    ''' Validates a day/month/year string with "/" separators. A two-digit year above 50 becomes
    ''' 19xx, and up to 50 becomes 20xx. The month must be 1 to 12, and comparing DateSerial's
    ''' result with the parts catches rollovers, so day 31 of month 4 is rejected. Any exception,
    ''' such as one from a non-numeric part, gives False.
    ''' </summary>
    Public Function DataOk(ByVal StrDate As String) As Boolean
        Dim i, j As Integer
        Dim aga As String
        Dim mese As String
        Dim anno As String
        Dim dta As Date
        Dim k As Integer

        Try
            i = InStr(StrDate, "/")
            If i = 0 Then
                DataOk = False
                Exit Function
            End If
            j = InStr(i + 1, StrDate, "/")
            If j = 0 Then
                DataOk = False
                Exit Function
            End If
            aga = Trim(Mid(StrDate, 1, i - 1))
            mese = Trim(Mid(StrDate, i + 1, j - i - 1))
            anno = Trim(Mid(StrDate, j + 1))
            If Len(anno) <> 2 And Len(anno) <> 4 Then
                DataOk = False
                Exit Function
            End If
            ' Two-digit years split at 50: "50" becomes 2050 and "51" becomes 1951.
            If Len(anno) = 2 Then
                Dim value As Object
                value = CInt(anno)
                If value > 50 Then
                    anno = "19" & anno
                Else
                    anno = "20" & anno
                End If
            End If
            ' mese is text; comparing it with numbers converts it, and a non-numeric month throws
            ' into the Catch.
            If mese < 1 OrElse mese > 12 Then
                DataOk = False
                Exit Function
            End If
            dta = DateSerial(anno, mese, aga)
            If dta.Day = CInt(aga) AndAlso dta.Month = CInt(mese) Then
                k = 0
            Else
                k = 1
            End If
            If k Or dta.Year <> CInt(anno) Then
                DataOk = False
            Else
                DataOk = True
            End If
        Catch
            DataOk = False
        End Try
    End Function

    ''' <summary>
    ''' Same parse as DataOk without the validation, so rollovers are kept: day 31 of month 4 yields
    ''' the first day of month 5. On failure it returns Nothing, which is Date.MinValue, and SQLDate
    ''' and DSDate test for that.
    ''' </summary>
    Public Function DataReale(ByVal StrDate As String) As Date
        Dim i, j As Integer
        Dim aga As String
        Dim mese As String
        Dim anno As String

        DataReale = Nothing
        Try
            i = InStr(StrDate, "/")
            If i = 0 Then
                Exit Function
            End If
            j = InStr(i + 1, StrDate, "/")
            If j = 0 Then
                Exit Function
            End If
            mese = Trim(Mid(StrDate, i + 1, j - i - 1))
            aga = Trim(Mid(StrDate, 1, i - 1))
            anno = Trim(Mid(StrDate, j + 1))
            If Len(anno) <> 2 And Len(anno) <> 4 Then
                Exit Function
            End If
            If Len(anno) = 2 Then
                Dim value As Object
                value = CInt(anno)
                If value > 50 Then
                    anno = "19" & anno
                Else
                    anno = "20" & anno
                End If
            End If
            ' DateSerial receives the parts as text and converts them; a non-numeric part throws
            ' and gives Nothing.
            DataReale = DateSerial(anno, mese, aga)
        Catch
            DataReale = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The overload is chosen by the type of the fallback. Nothing or DBNull returns the fallback,
    ''' and so does a failed conversion; ChkNull(x, False) on the text "abc", for example, gives
    ''' False. The one-argument form uses "", and the Object overload returns the value unconverted.
    ''' </summary>
    Public Function ChkNull(ByVal Oggetto As Object) As String
        Return ChkNull(Oggetto, "")
    End Function

    Public Function ChkNull(ByVal Oggetto As Object, ByVal ValueForNull As Date) As Date
        Try
            If Oggetto Is Nothing Then
                ChkNull = ValueForNull
            ElseIf IsDBNull(Oggetto) Then
                ChkNull = ValueForNull
            Else
                ChkNull = Convert.ToDateTime(Oggetto)
            End If
        Catch ex As Exception
            ChkNull = ValueForNull
        End Try
    End Function

    Public Function ChkNull(ByVal Oggetto As Object, ByVal ValueForNull As Boolean) As Boolean
        Try
            If Oggetto Is Nothing Then
                ChkNull = ValueForNull
            ElseIf IsDBNull(Oggetto) Then
                ChkNull = ValueForNull
            Else
                ChkNull = Convert.ToBoolean(Oggetto)
            End If
        Catch ex As Exception
            ChkNull = ValueForNull
        End Try
    End Function

    Public Function ChkNull(ByVal Oggetto As Object, ByVal ValueForNull As Char) As Char
        Try
            If Oggetto Is Nothing Then
                ChkNull = ValueForNull
            ElseIf IsDBNull(Oggetto) Then
                ChkNull = ValueForNull
            Else
                ChkNull = Convert.ToChar(Oggetto)
            End If
        Catch ex As Exception
            ChkNull = ValueForNull
        End Try
    End Function

    Public Function ChkNull(ByVal Oggetto As Object, ByVal ValueForNull As String) As String
        Try
            If Oggetto Is Nothing Then
                ChkNull = ValueForNull
            ElseIf IsDBNull(Oggetto) Then
                ChkNull = ValueForNull
            Else
                ChkNull = Convert.ToString(Oggetto)
            End If
        Catch ex As Exception
            ChkNull = ValueForNull
        End Try
    End Function

    Public Function ChkNull(ByVal Oggetto As Object, ByVal ValueForNull As Decimal) As Decimal
        Try
            If Oggetto Is Nothing Then
                ChkNull = ValueForNull
            ElseIf IsDBNull(Oggetto) Then
                ChkNull = ValueForNull
            Else
                ChkNull = Convert.ToDecimal(Oggetto)
            End If
        Catch ex As Exception
            ChkNull = ValueForNull
        End Try
    End Function

    Public Function ChkNull(ByVal Oggetto As Object, ByVal ValueForNull As Short) As Short
        Try
            If Oggetto Is Nothing Then
                ChkNull = ValueForNull
            ElseIf IsDBNull(Oggetto) Then
                ChkNull = ValueForNull
            Else
                ChkNull = Convert.ToInt16(Oggetto)
            End If
        Catch ex As Exception
            ChkNull = ValueForNull
        End Try
    End Function

    Public Function ChkNull(ByVal Oggetto As Object, ByVal ValueForNull As Object) As Object
        If Oggetto Is Nothing Then
            ChkNull = ValueForNull
        ElseIf IsDBNull(Oggetto) Then
            ChkNull = ValueForNull
        Else
            ChkNull = Oggetto
        End If
    End Function

    ''' <summary>
    ''' Rounds half up by adding 0.5 before Int, which floors. (1.25, 1) gives Int(13) / 10 = 1.3,
    ''' and (-1.25, 1) gives Int(-12) / 10 = -1.2.
    ''' </summary>
    Public Function Arrotonda(ByVal Numero As Double, ByVal NumeroDecimali As Integer)
        Return Int(Numero * 10 ^ NumeroDecimali + 0.5) / 10 ^ NumeroDecimali
    End Function

    ''' <summary>
    ''' True only for one or more digits with no sign or spaces: "007" passes, while "-1" and "" do
    ''' not.
    ''' </summary>
    Public Function IsInteger(ByVal test As String) As Boolean
        Dim r As System.Text.RegularExpressions.Regex
        Dim m As System.Text.RegularExpressions.Match
        r = New System.Text.RegularExpressions.Regex("^[0-9]\d*$")
        m = r.Match(test)
        IsInteger = m.Success
    End Function

    ''' <summary>
    ''' Checks an 11-digit VAT number. Digits 1, 3, 5, 7 and 9 are summed. Digits 2, 4, 6, 8 and 10
    ''' are doubled, and a double above 9 counts as the sum of its digits. The check digit is 10
    ''' minus the last digit of the total, or 0. For "12345678903": 1+3+5+7+9 = 25; the doubles 2,
    ''' 8, 12→3, 16→7 and 0 sum to 22; 5 + 2 = 7 and 10 - 7 = 3, which equals digit 11. Every
    ''' failure shows its message with MsgBox and returns False.
    ''' </summary>
    Public Function Ctr_PIva(ByVal PIva As String, Optional ByVal DError As String = "") As Boolean
        Dim i As Integer, t As Integer, A As Integer

        If IsInteger(PIva) Then
            If Len(PIva) = 11 Then
                If Val(PIva) <> 0 Then
                    t = Val(Mid(PIva, 1, 1))
                    t = t + Val(Mid(PIva, 3, 1))
                    t = t + Val(Mid(PIva, 5, 1))
                    t = t + Val(Mid(PIva, 7, 1))
                    t = t + Val(Mid(PIva, 9, 1))

                    If Val(Mid(PIva, 2, 1)) * 2 > 9 Then
                        A = Val(Mid(Trim(Str(Val(Mid(PIva, 2, 1)) * 2)), 1, 1)) + Val(Mid(Trim(Str(Val(Mid(PIva, 2, 1)) * 2)), 2, 1))
                    Else
                        A = Val(Mid(PIva, 2, 1)) * 2
                    End If
                    If Val(Mid(PIva, 4, 1)) * 2 > 9 Then
                        A = A + Val(Mid(Trim(Str(Val(Mid(PIva, 4, 1)) * 2)), 1, 1)) + Val(Mid(Trim(Str(Val(Mid(PIva, 4, 1)) * 2)), 2, 1))
                    Else
                        A = A + Val(Mid(PIva, 4, 1)) * 2
                    End If
                    If Val(Mid(PIva, 6, 1)) * 2 > 9 Then
                        A = A + Val(Mid(Trim(Str(Val(Mid(PIva, 6, 1)) * 2)), 1, 1)) + Val(Mid(Trim(Str(Val(Mid(PIva, 6, 1)) * 2)), 2, 1))
                    Else
                        A = A + Val(Mid(PIva, 6, 1)) * 2
                    End If
                    If Val(Mid(PIva, 8, 1)) * 2 > 9 Then
                        A = A + Val(Mid(Trim(Str(Val(Mid(PIva, 8, 1)) * 2)), 1, 1)) + Val(Mid(Trim(Str(Val(Mid(PIva, 8, 1)) * 2)), 2, 1))
                    Else
                        A = A + Val(Mid(PIva, 8, 1)) * 2
                    End If
                    If Val(Mid(PIva, 10, 1)) * 2 > 9 Then
                        A = A + Val(Mid(Trim(Str(Val(Mid(PIva, 10, 1)) * 2)), 1, 1)) + Val(Mid(Trim(Str(Val(Mid(PIva, 10, 1)) * 2)), 2, 1))
                    Else
                        A = A + Val(Mid(PIva, 10, 1)) * 2
                    End If

                    ' Only the units digits of t and A are kept and added, then the units digit is
                    ' taken again. Since t and A are each at most 45, one Mid on the second
                    ' character is enough.
                    If t > 9 Then
                        i = Val(Mid(Trim(Str(t)), 2, 1))
                    Else
                        i = t
                    End If
                    If A > 9 Then
                        i = i + Val(Mid(Trim(Str(A)), 2, 1))
                    Else
                        i = i + A
                    End If
                    If i > 9 Then
                        i = Val(Mid(Trim(Str(i)), 2, 1))
                    End If
                    If i <> 0 Then
                        i = 10 - i
                    End If
                    If Trim(Str(i)) = Mid(PIva, 11, 1) Then
                        Return True
                    Else
                        DError = "La partita IVA è errata!"
                    End If
                Else
                    DError = "La partita IVA è formata solo da numeri e il totale dei numeri deve essere diverso da zero!"
                End If
            Else
                DError = "Lunghezza della partita IVA errata!"
            End If
        Else
            DError = "P.Iva è composta solo da numeri"
        End If
        MsgBox(DError)
        Return False
    End Function

    ''' <summary>
    ''' Computes the check letter from the first 15 characters after trimming, so a full
    ''' 16-character code can be passed and its own last letter is ignored. Characters in odd
    ''' positions add their value from the first table and those in even positions from the second;
    ''' in both tables, digits 0 to 9 count like A to J. The sum modulo 26 picks a letter counting
    ''' from A. For "AB", A adds 1 and B adds 1, so the total 2 gives "C". Lowercase letters and
    ''' other characters add nothing.
    ''' </summary>
    Public Function Car_CFis(ByVal CFis As String) As String
        'serve a trovare l'ultimo carattere del codice fiscale (carattere di controllo)
        'i parametri sono
        'CFis: codice fiscale
        CFis = Trim(Mid(CFis, 1, 15))
        Dim i As Integer, k As Integer
        Dim cr As String, Asc As Long, Car_Controllo As String

        For i = 1 To Len(CFis) Step 2
            cr = Mid(CFis, i, 1)
            Select Case cr
                Case "A"
                    Asc = Asc + 1
                Case "B"
                    Asc = Asc + 0
                Case "C"
                    Asc = Asc + 5
                Case "D"
                    Asc = Asc + 7
                Case "E"
                    Asc = Asc + 9
                Case "F"
                    Asc = Asc + 13
                Case "G"
                    Asc = Asc + 15
                Case "H"
                    Asc = Asc + 17
                Case "I"
                    Asc = Asc + 19
                Case "J"
                    Asc = Asc + 21
                Case "K"
                    Asc = Asc + 2
                Case "L"
                    Asc = Asc + 4
                Case "M"
                    Asc = Asc + 18
                Case "N"
                    Asc = Asc + 20
                Case "O"
                    Asc = Asc + 11
                Case "P"
                    Asc = Asc + 3
                Case "Q"
                    Asc = Asc + 6
                Case "R"
                    Asc = Asc + 8
                Case "S"
                    Asc = Asc + 12
                Case "T"
                    Asc = Asc + 14
                Case "U"
                    Asc = Asc + 16
                Case "V"
                    Asc = Asc + 10
                Case "W"
                    Asc = Asc + 22
                Case "X"
                    Asc = Asc + 25
                Case "Y"
                    Asc = Asc + 24
                Case "Z"
                    Asc = Asc + 23
                Case "0"
                    Asc = Asc + 1
                Case "1"
                    Asc = Asc + 0
                Case "2"
                    Asc = Asc + 5
                Case "3"
                    Asc = Asc + 7
                Case "4"
                    Asc = Asc + 9
                Case "5"
                    Asc = Asc + 13
                Case "6"
                    Asc = Asc + 15
                Case "7"
                    Asc = Asc + 17
                Case "8"
                    Asc = Asc + 19
                Case "9"
                    Asc = Asc + 21
            End Select
        Next
        For i = 2 To Len(CFis) Step 2
            cr = Mid(CFis, i, 1)
            Select Case cr
                Case "A"
                    Asc = Asc + 0
                Case "B"
                    Asc = Asc + 1
                Case "C"
                    Asc = Asc + 2
                Case "D"
                    Asc = Asc + 3
                Case "E"
                    Asc = Asc + 4
                Case "F"
                    Asc = Asc + 5
                Case "G"
                    Asc = Asc + 6
                Case "H"
                    Asc = Asc + 7
                Case "I"
                    Asc = Asc + 8
                Case "J"
                    Asc = Asc + 9
                Case "K"
                    Asc = Asc + 10
                Case "L"
                    Asc = Asc + 11
                Case "M"
                    Asc = Asc + 12
                Case "N"
                    Asc = Asc + 13
                Case "O"
                    Asc = Asc + 14
                Case "P"
                    Asc = Asc + 15
                Case "Q"
                    Asc = Asc + 16
                Case "R"
                    Asc = Asc + 17
                Case "S"
                    Asc = Asc + 18
                Case "T"
                    Asc = Asc + 19
                Case "U"
                    Asc = Asc + 20
                Case "V"
                    Asc = Asc + 21
                Case "W"
                    Asc = Asc + 22
                Case "X"
                    Asc = Asc + 23
                Case "Y"
                    Asc = Asc + 24
                Case "Z"
                    Asc = Asc + 25
                Case "0"
                    Asc = Asc + 0
                Case "1"
                    Asc = Asc + 1
                Case "2"
                    Asc = Asc + 2
                Case "3"
                    Asc = Asc + 3
                Case "4"
                    Asc = Asc + 4
                Case "5"
                    Asc = Asc + 5
                Case "6"
                    Asc = Asc + 6
                Case "7"
                    Asc = Asc + 7
                Case "8"
                    Asc = Asc + 8
                Case "9"
                    Asc = Asc + 9
            End Select
        Next
        k = Asc Mod 26
        Select Case k
            Case 0
                Car_Controllo = "A"
            Case 1
                Car_Controllo = "B"
            Case 2
                Car_Controllo = "C"
            Case 3
                Car_Controllo = "D"
            Case 4
                Car_Controllo = "E"
            Case 5
                Car_Controllo = "F"
            Case 6
                Car_Controllo = "G"
            Case 7
                Car_Controllo = "H"
            Case 8
                Car_Controllo = "I"
            Case 9
                Car_Controllo = "J"
            Case 10
                Car_Controllo = "K"
            Case 11
                Car_Controllo = "L"
            Case 12
                Car_Controllo = "M"
            Case 13
                Car_Controllo = "N"
            Case 14
                Car_Controllo = "O"
            Case 15
                Car_Controllo = "P"
            Case 16
                Car_Controllo = "Q"
            Case 17
                Car_Controllo = "R"
            Case 18
                Car_Controllo = "S"
            Case 19
                Car_Controllo = "T"
            Case 20
                Car_Controllo = "U"
            Case 21
                Car_Controllo = "V"
            Case 22
                Car_Controllo = "W"
            Case 23
                Car_Controllo = "X"
            Case 24
                Car_Controllo = "Y"
            Case 25
                Car_Controllo = "Z"
        End Select

        Return Car_Controllo
    End Function

    ''' <summary>
    ''' Writes one DataRow to NomeTabellaSQL as literal SQL chosen by its TipoElaborazione column: 1
    ''' is INSERT, 2 is UPDATE with sWhere, and 4 is DELETE with sWhere. Every column except the
    ''' last of the row's table is written. Booleans become -1/0, dates 'yyyyMMdd', and strings are
    ''' quoted with doubled quotes. Errors are shown with the table name and IdxRiga (when above 0)
    ''' and are not rethrown.
    ''' </summary>
    Public Sub PopolaTabella(ByVal dr As DataRow, ByVal NomeTabellaSQL As String, ByVal sWhere As String, _
                             Optional ByVal IdxRiga As Integer = 0)
        Dim Cmd As SqlCeCommand
        Try
            Dim sSQL As String
            Dim i As Integer
            Try
                Select Case dr.Item("TipoElaborazione")
                    Case 1 'INSERT
                        sSQL = "INSERT INTO " & NomeTabellaSQL & " ("
                        For i = 0 To dr.Table.Columns.Count - 2
                            sSQL &= dr.Table.Columns(i).ColumnName & ", "
                        Next
                        ' Drops the trailing ", " left by the loop.
                        sSQL = sSQL.Substring(0, sSQL.Length - 2)
                        sSQL &= ") VALUES ("
                        For i = 0 To dr.Table.Columns.Count - 2
                            Select Case dr.Table.Columns(i).DataType.FullName
                                Case "System.Boolean"
                                    If dr(i) Then 'CBool
                                        sSQL &= "-1, " '<---- FALSE = 0 SQL = TRUE RS = -1 SQL, TRUE = 1 o qualsiasi diverso da 0 RecordSet
                                    Else
                                        sSQL &= "0, "
                                    End If
                                Case "System.DateTime"   'Date
                                    sSQL &= "'" & Format(dr.Item(i), "yyyyMMdd") & "', "
                                Case "System.Int64", "System.Int32", "System.Int16" 'Long, Integer
                                    sSQL &= dr.Item(i) & ", "
                                Case "System.Decimal", "System.Float", "System.Double"  'Double
                                    ' The value is first turned into text by the current culture,
                                    ' so a decimal shown as "3,5" is written as 3.5.
                                    sSQL &= Replace(dr.Item(i), ",", ".") & ", "
                                Case "System.String"   'String
                                    sSQL &= "'" & Replace(dr.Item(i), "'", "''") & "', "
                                Case Else
                                    MsgBox(dr.Table.Columns(i).DataType.FullName)
                            End Select
                        Next
                        sSQL = sSQL.Substring(0, sSQL.Length - 2)
                        sSQL &= ")"
                    Case 2 'UPDATE
                        sSQL = "UPDATE " & NomeTabellaSQL & " SET "
                        For i = 0 To dr.Table.Columns.Count - 2
                            sSQL &= dr.Table.Columns(i).ColumnName & " = "
                            Select Case dr.Table.Columns(i).DataType.FullName
                                Case "System.Boolean"
                                    If dr(i) Then 'CBool
                                        sSQL &= "-1, " '<---- FALSE = 0 SQL = TRUE RS = -1 SQL, TRUE = 1 o qualsiasi diverso da 0 RecordSet
                                    Else
                                        sSQL &= "0, "
                                    End If
                                Case "System.DateTime"   'Date
                                    sSQL &= "'" & Format(dr.Item(i), "yyyyMMdd") & "', "
                                Case "System.Int64", "System.Int32", "System.Int16"  'Long, Integer
                                    sSQL &= dr.Item(i) & ", "
                                Case "System.Decimal", "System.Double"  'Double
                                    sSQL &= Replace(dr.Item(i), ",", ".") & ", "
                                Case "System.String"   'String
                                    sSQL &= "'" & Replace(dr.Item(i), "'", "''") & "', "
                                Case Else
                                    MsgBox(dr.Table.Columns(i).DataType.FullName)
                            End Select
                        Next
                        sSQL = sSQL.Substring(0, sSQL.Length - 2)
                        sSQL &= " WHERE " & sWhere
                    Case 4 'DELETE
                        sSQL = "DELETE FROM " & NomeTabellaSQL & " WHERE " & sWhere
                End Select
                Cmd = New SqlCeCommand(sSQL, gConn)
                Cmd.ExecuteNonQuery()
            Catch ex As SqlCeException
                Dim s As String = "PopolaTabella '" & NomeTabellaSQL & "'"
                If IdxRiga > 0 Then s = s & " N.Riga: " & IdxRiga
                s = s & ". ERRORE: " & ex.Message
                MsgBox(s, MsgBoxStyle.SystemModal)
            Catch exRT As Exception
                Dim s As String = "PopolaTabella '" & NomeTabellaSQL & "'"
                If IdxRiga > 0 Then s = s & " N.Riga: " & IdxRiga
                s = s & ". ERRORE: " & exRT.Message
                MsgBox(s, MsgBoxStyle.SystemModal)
            End Try
        Finally
            If Not Cmd Is Nothing Then
                Cmd.Dispose()
            End If
        End Try
    End Sub

    Public Function ConvBool(ByVal s As String) As Boolean
        'N,n,0,""=FALSE
        'S,s,1=TRUE
        'ATTENZIONE!!!: LE CLAUSOLE SELECT CASE  HANNO ORDINE RILEVANTE!!!
        Select Case s
            Case "", "0", "N", "n"
                ConvBool = False
            Case "1", "S", "s"
                ConvBool = True
            ' This clause compares text. "Y" and "10" sort after "1" and give True, while "-"
            ' sorts before it, matches no Case and leaves the default False.
            Case Is > CStr(1I)
                ConvBool = True
        End Select
    End Function

    ''' <summary>
    ''' Uses the same control code as WarmBoot, preceded by SetCleanRebootFlag; that call is the
    ''' only difference between the two.
    ''' </summary>
    Public Sub HardReset()
        Dim ioaddr As Int32 = &H101003CI
        Dim resCode As Int32 = 0I
        SetCleanRebootFlag()
        KernelIoControl(ioaddr, IntPtr.Zero, 0I, IntPtr.Zero, 0I, resCode)
    End Sub
    ''' <summary>
    ''' Main calls this when an exception escaped startup or the message loop.
    ''' </summary>
    Public Sub WarmBoot()
        Dim ioaddr As Int32 = &H101003CI
        Dim resCode As Int32 = 0I
        KernelIoControl(ioaddr, IntPtr.Zero, 0I, IntPtr.Zero, 0I, resCode)
    End Sub
    ''' <summary>
    ''' Returns the battery percentage, or -1 when GetSystemPowerStatusEx fails. The Ex2 call is
    ''' tried only after that call succeeds, and its value replaces the first one only when the call
    ''' reports the full size of the class. Anything above 100, such as 255, is returned as 100.
    ''' </summary>
    Public Function GetBatteryStatus() As Double
        Dim sysPowerStatEx As New SYSTEM_POWER_STATUS_EX()
        Dim sysPowerStatEx2 As New SYSTEM_POWER_STATUS_EX2()
        Dim success As UInt32
        Dim dwRet As Double = -1

        success = GetSystemPowerStatusEx(sysPowerStatEx, False)
        If success = 1 Then
            dwRet = sysPowerStatEx.BatteryLifePercent
        End If

        ' If we got a valid response and the OS is CE.NET 5.0,
        ' GetSystemPowerStatusEx2 will provide us with more information.
        If dwRet >= 0 Then
            Dim powerStatus2success As UInt32 = GetSystemPowerStatusEx2(sysPowerStatEx2, Convert.ToUInt32(Marshal.SizeOf(sysPowerStatEx2)), False)
            If powerStatus2success = Marshal.SizeOf(sysPowerStatEx2) Then
                dwRet = sysPowerStatEx2.BatteryLifePercent
            End If
        End If
        If dwRet > 100 Then
            dwRet = 100
        End If
        Return dwRet
    End Function

    ' The structure for the MemoryStatus function
    Public Structure MEMORYSTATUS
        Public dwLength As UInt32
        Public dwMemoryLoad As UInt32
        Public dwTotalPhys As UInt32
        Public dwAvailPhys As UInt32
        Public dwTotalPageFile As UInt32
        Public dwAvailPageFile As UInt32
        Public dwTotalVirtual As UInt32
        Public dwAvailVirtual As UInt32
    End Structure

    ' This returns a MEMORYSTATUS structure filled in with
    ' the information about the system's memory usage.
    Declare Sub GlobalMemoryStatus Lib "coredll.dll" (ByRef ms As MEMORYSTATUS)

    ' This returns the number of bytes of main memory allocated to secondary 
    ' (storage) and primary RAM.
    Declare Function GetSystemMemoryDivision Lib "coredll.dll" ( _
       ByRef lpdwStorePages As UInt32 _
     , ByRef lpdwRamPages As UInt32 _
     , ByRef lpdwPageSize As UInt32 _
     ) As Integer

    ''' <summary>
    ''' Fills ms through GlobalMemoryStatus; the caller passes in the structure that receives the
    ''' counts.
    ''' </summary>
    Public Sub GetMemoryStatus(ByRef ms As MEMORYSTATUS)
        GlobalMemoryStatus(ms)
    End Sub

    ''' <summary>
    ''' Scans the root for entries whose attributes contain every bit of 272. It returns the first
    ''' one whose name matches DefaultDir (case-insensitive), which stops the scan; failing that, it
    ''' returns the last such entry enumerated. With no such entry it returns DefaultDir unchanged,
    ''' which the caller then checks for existence.
    ''' </summary>
    Friend Function StorageCard(ByVal DefaultDir As String) As String
        'NEL CASO SIANO PRESENTI PIU' STORAGE CARDS, UTILIZZO IL PRIMO PUNTO DI MONTAGGIO DISPONIBILE
        Dim File_Dir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo("\")
        Dim FSinfo As System.IO.FileSystemInfo
        Dim ret As String
        ret = ""
        For Each FSinfo In File_Dir.GetFileSystemInfos
            If 272 = (FSinfo.Attributes And 272) Then
                ret = System.IO.Path.GetFullPath(FSinfo.Name())
                If ret.ToUpper = DefaultDir.ToUpper Then
                    Exit For
                End If
            End If
        Next
        If ret <> "" Then
            StorageCard = ret
        Else
            StorageCard = DefaultDir
        End If
    End Function

    ''' <summary>
    ''' Looks for a file with the INI's name in each such root folder, then in gAppPath, and moves
    ''' (not copies) the first one found to gFileIni, returning its folder through PathRecuperoINI.
    ''' Returns False when none exists, leaving PathRecuperoINI unchanged.
    ''' </summary>
    Friend Function Recupera_FileINI(ByRef PathRecuperoINI As String) As Boolean
        Dim File_Dir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo("\")
        Dim FSinfo As System.IO.FileSystemInfo
        Dim DirectoryPath As String
        Dim INIPath As String
        Dim ININame As String
        Dim INIDirectory As String
        Dim Trovato As Boolean


        Trovato = False
        INIDirectory = System.IO.Path.GetDirectoryName(gFileIni)
        ININame = System.IO.Path.GetFileName(gFileIni)
        For Each FSinfo In File_Dir.GetFileSystemInfos
            If 272 = (FSinfo.Attributes And 272) Then
                DirectoryPath = System.IO.Path.GetFullPath(FSinfo.Name())
                INIPath = System.IO.Path.Combine(DirectoryPath, ININame)
                If System.IO.File.Exists(INIPath) Then
                    System.IO.File.Move(INIPath, gFileIni)
                    PathRecuperoINI = DirectoryPath
                    Trovato = True
                    Exit For
                End If
            End If
        Next
        If Not Trovato Then
            INIPath = System.IO.Path.Combine(gAppPath, ININame)
            If System.IO.File.Exists(INIPath) Then
                System.IO.File.Move(INIPath, gFileIni)
                PathRecuperoINI = gAppPath
                Trovato = True
            End If
        End If

        Return Trovato
    End Function

    ''' <summary>
    ''' Closes gConn, deletes the database file and clears gDS; the caller must then recreate the
    ''' database. Returns False with a message when the close or the delete throws.
    ''' </summary>
    Friend Function Cancella_DATABASE() As Boolean
        'Non utilizzo la RemoveDatabase poiche' quando chiamata multiplen volte genera Exception
        'IL File Database viene completamente cancellato. Bisogna poi comunque ricreare anche il database.
        Try
            Cancella_DATABASE = False
            CloseDBConnection()
            ' File.Delete does not treat a missing file as an error, so a second deletion still
            ' returns True.
            System.IO.File.Delete(gDatabaseFile)
            If Not gDS Is Nothing Then gDS.Clear()
            Cancella_DATABASE = True
        Catch ex As Exception
            MsgBox(ex.Message)
            Cancella_DATABASE = False
        Finally
            Cancella_DATABASE = Cancella_DATABASE
        End Try
    End Function

    ''' <summary>
    ''' Creates an empty database at gConnStr, opens gConn and shows frmCreateDatabase modally with
    ''' the splash form hidden; the form's pbEsito decides the result. On success the flags are
    ''' reset through Aggiorna_Flags(Dopo_Ricrea_DB). On failure a message says the program will
    ''' close, and the connection is closed. Any exception, including CreateDatabase on an existing
    ''' file, returns False without a message.
    ''' </summary>
    Friend Function Ricrea_DATABASE() As Boolean

        Dim Ok As Boolean
        Try
            Ok = False
            Dim Engine As New SqlCeEngine(gConnStr)

            Engine.CreateDatabase()
            Engine.Dispose()

            OpenDBConnection()
            Dim Form As New frmCreateDatabase
            frmSplash.Hide()
            Form.ShowDialog()
            Ok = Form.pbEsito
            Form.Dispose()
            frmSplash.Show()
            Application.DoEvents()

            If Ok Then
                Call Aggiorna_Flags(AggiornaFlags.Dopo_Ricrea_DB)
            Else
                MsgBox("Errore durante la creazione del database! Il programma verrà chiuso!", MsgBoxStyle.Exclamation, "Attenzione")
            End If
            ' Exit Function still runs the Finally, which sets the return value from Ok.
            Exit Function
        Catch ex As Exception
            Ok = False
        Finally
            If Not Ok Then
                Call CloseDBConnection()
            End If
            Ricrea_DATABASE = Ok
        End Try

    End Function

    ''' <summary>
    ''' Opens gConn only when it is not already Open, using gConnStr or the given string, and
    ''' returns the resulting state. Open errors are shown, not thrown, so callers must test the
    ''' returned state.
    ''' </summary>
    Friend Function OpenDBConnection(Optional ByVal gConnStrTemp As String = "") As System.Data.ConnectionState
        Try
            If gConn.State <> ConnectionState.Open Then
                If gConnStrTemp = "" Then
                    gConn.ConnectionString = gConnStr
                Else
                    gConn.ConnectionString = gConnStrTemp
                End If
                gConn.Open()
            End If
        Catch exSqlCE As SqlCeException
            MessageBox.Show("Impossibile effettuare CONNESSIONE al DataBase '" & gDatabaseFile & "'. Errore:" & exSqlCE.Message)
        Catch ex As Exception
            MessageBox.Show("Impossibile effettuare CONNESSIONE al DataBase '" & gDatabaseFile & "'. Errore:" & ex.Message)
        Finally
            OpenDBConnection = gConn.State
        End Try
    End Function

    ''' <summary>
    ''' Closes gConn when it is not already closed; errors are only shown.
    ''' </summary>
    Friend Sub CloseDBConnection()
        Try
            If gConn.State <> ConnectionState.Closed Then
                gConn.Close()
            End If
        Catch exSqlCE As SqlCeException
            MessageBox.Show("Impossibile chiudere la connessione al DataBase. Errore: " & exSqlCE.Message)
        Catch ex As Exception
            MessageBox.Show("Impossibile chiudere la connessione al DataBase. Errore: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the database file to a file of the same name in gBackUpPath, replacing any older
    ''' copy; for example, "\Program Files\App\Data.sdf" goes to "\Storage Card\Data.sdf". It
    ''' returns False without copying when the database already sits in the backup folder (compared
    ''' case-insensitively), since the copy would be the file itself. The connection is closed for
    ''' the copy and reopened afterwards whether or not the copy worked.
    ''' </summary>
    Friend Function BackupDB() As Boolean
        Dim BackUpFileName As String
        Dim BackupDBDir As String
        Dim ok As Boolean = False

        BackupDBDir = System.IO.Path.GetDirectoryName(gDatabaseFile)
        If BackupDBDir.ToUpper <> gBackUpPath.ToUpper Then
            BackUpFileName = System.IO.Path.Combine(gBackUpPath, System.IO.Path.GetFileName(gDatabaseFile))
            If BackUpFileName.ToUpper <> gDatabaseFile.ToUpper Then
                Try
                    Cursor.Current = Cursors.WaitCursor
                    Cursor.Show()

                    gConn.Close()
                    System.IO.File.Delete(BackUpFileName)
                    System.IO.File.Copy(gDatabaseFile, BackUpFileName, True)
                    ok = True
                Catch exIO As System.IO.IOException
                    ok = False
                    MessageBox.Show("BackupDB. Errore: " & exIO.Message)
                Catch ex As Exception
                    ok = False
                    MessageBox.Show("BackupDB. Errore: " & ex.Message)
                Finally
                    Cursor.Current = Cursors.Default
                    Cursor.Show()
                End Try

                'RIAPERTURA CONNESSIONE DATABASE

                Try
                    ' Reopen errors are shown but do not change the returned result.
                    gConn.ConnectionString = gConnStr
                    gConn.Open()
                Catch exSqlCE As SqlCeException
                    MessageBox.Show("BackupDB. Open DB Connection. Errore: " & exSqlCE.Message)
                Catch ex As Exception
                    MessageBox.Show("BackupDB. Open DB Connection. Errore: " & ex.Message)
                End Try

            End If
        End If

        BackupDB = ok

    End Function

    ''' <summary>
    ''' Copies the same-named backup from gBackUpPath over the database file, with the same folder
    ''' checks as BackupDB. An IOException, such as one for a missing backup, returns False without
    ''' a message; other errors show one. The Finally always reopens gConn with gConnStr, and an
    ''' exception from that Open is not caught here.
    ''' </summary>
    Friend Function RipristinoDBBackup() As Boolean

        Dim BackupFromFile As String
        Dim BackupDBDir As String
        Dim ok As Boolean = False

        BackupDBDir = System.IO.Path.GetDirectoryName(gDatabaseFile)
        If BackupDBDir.ToUpper <> gBackUpPath.ToUpper Then
            BackupFromFile = System.IO.Path.Combine(gBackUpPath, System.IO.Path.GetFileName(gDatabaseFile))
            If BackupFromFile.ToUpper <> gDatabaseFile.ToUpper Then
                Try
                    gConn.Close()
                    System.IO.File.Copy(BackupFromFile, gDatabaseFile, True)
                    ok = True
                Catch exIO As System.IO.IOException
                    ok = False
                Catch ex As Exception
                    MsgBox(ex.Message)
                    ok = False
                Finally
                    gConn.ConnectionString = gConnStr
                    gConn.Open()
                End Try
            End If
        End If
        
        RipristinoDBBackup = ok
    End Function

End Module
