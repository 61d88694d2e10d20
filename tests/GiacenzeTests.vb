Imports Dorvalin

''' <summary>
''' J18g/J19: the truck stock (Progressivi) moved by the rows of a saved document, given back before
''' a stored document is written again, read for the quantity form, and the gift campaigns left
''' available by it; the category search of J18a. Article 1 has 10 pieces, lot "" and 2 in lot "L2".
''' </summary>
Public Class GiacenzeTests

    Public Sub New()
        Ambiente.NuovoDatabase()
        gGiacenzeGadget = False
        gNomeCampo_FiltroArtCaricati = "QtaIniziale"
        Progressivo("''", 10)
        Progressivo("'L2'", 2)
    End Sub

    Private Sub Progressivo(ByVal Lotto As String, ByVal Qta As Integer)
        EseguiSQL("INSERT INTO Progressivi (Articolo, Lotto, QtaIniziale, QtaDisponibile, QtaCarico, QtaRiordino, CaricatoProgressivo, QtaMovMercePositiva, QtaMovMerceNegativa, QtaInventarioPositiva, QtaInventarioNegativa) " &
                  "VALUES (1, " & Lotto & ", " & Qta & ", " & Qta & ", 0, 0, 0, 0, 0, 0, 0)")
    End Sub

    Private Function Progressivi(ByVal Lotto As String) As Double()
        Using Rdr = EseguiReader("SELECT QtaDisponibile, QtaRiordino, CaricatoProgressivo FROM Progressivi WHERE Articolo = 1 AND Lotto = '" & Lotto & "'")
            Assert.True(Rdr.Read)
            Return New Double() {CDbl(Rdr.GetValue(0)), CDbl(Rdr.GetValue(1)), CDbl(Rdr.GetValue(2))}
        End Using
    End Function

    <Fact>
    Public Sub VenditaScaricaLaGiacenzaEDaRiordinare()
        modDocumenti.GiacenzaArticolo("1", "", "1", "", "3.5", 1, False)
        Assert.Equal(New Double() {6.5, 3.5, 0}, Progressivi(""))
        Assert.Equal(8.5D, modDocumenti.CalcolaGiacenza(1, ""))
    End Sub

    <Fact>
    Public Sub CaricoSuUnLottoNuovoNeFaLaRiga_ResoNonVendibileENeutraNonMuovono()
        modDocumenti.GiacenzaArticolo("7", "", "1", "L9", "4", 1, False)
        modDocumenti.GiacenzaArticolo("5", "", "1", "L9", "1", 1, False)
        modDocumenti.GiacenzaArticolo("A", "", "1", "L9", "1", 1, False)
        Assert.Equal(New Double() {4, 0, 4}, Progressivi("L9"))
        Assert.Equal(4D, modDocumenti.CalcolaGiacenza(1, "L9"))
    End Sub

    <Fact>
    Public Sub OmaggioGadgetMuoveSoloConGiacenzeGadget()
        modDocumenti.GiacenzaArticolo("2", "2", "1", "", "1", 1, False)
        Assert.Equal(10.0, Progressivi("")(0))

        gGiacenzeGadget = True
        modDocumenti.GiacenzaArticolo("2", "2", "1", "", "1", 1, False)
        Assert.Equal(9.0, Progressivi("")(0))
    End Sub

    <Fact>
    Public Sub RipristinaGiacenzeRestituisceLeRigheSalvate_NotaAccreditoColSegnoInverso()
        EseguiSQL("INSERT INTO DocumentiRighe (DocumentoTesta, DocumentoRiga, TipoRiga, TipoOmaggio, Articolo, Lotto, Quantita1) VALUES (5, 1, '1', '', 1, 'L2', 2)")
        EseguiSQL("INSERT INTO DocumentiRighe (DocumentoTesta, DocumentoRiga, TipoRiga, TipoOmaggio, Articolo, Lotto, Quantita1) VALUES (5, 2, '2', '1', 1, '', 1.5)")
        modDocumenti.GiacenzaArticolo("1", "", "1", "L2", "2", 1, False)
        modDocumenti.GiacenzaArticolo("2", "1", "1", "", "1.5", 1, False)

        modDocumenti.RipristinaGiacenze(5, 1, "")
        Assert.Equal(New Double() {10, 0, 0}, Progressivi(""))
        Assert.Equal(New Double() {2, 0, 0}, Progressivi("L2"))

        modDocumenti.GiacenzaArticolo("1", "", "1", "L2", "2", -1, False)
        modDocumenti.RipristinaGiacenze(5, 1, "N")
        Assert.Equal(New Double() {2, 0, 0}, Progressivi("L2"))
    End Sub

    <Fact>
    Public Sub CampagneOmaggiDisponibiliSoloConLaMerceOmaggio()
        EseguiSQL("INSERT INTO CampagneOmaggiTeste (CampagnaOmaggiTesta, Annullato, CampagnaOmaggio, Disponibile) VALUES (1, 0, 'OM1', 1)")
        EseguiSQL("INSERT INTO CampagneOmaggiTeste (CampagnaOmaggiTesta, Annullato, CampagnaOmaggio, Disponibile) VALUES (2, 0, 'OM2', 1)")
        EseguiSQL("INSERT INTO CampagneOmaggiRighe (CampagnaOmaggiTesta, CampagnaOmaggiRiga, Annullato, Articolo, Quantita, TipoRiga) VALUES (1, 1, 0, 3, 6, '1')")
        EseguiSQL("INSERT INTO CampagneOmaggiRighe (CampagnaOmaggiTesta, CampagnaOmaggiRiga, Annullato, Articolo, Quantita, TipoRiga) VALUES (1, 2, 0, 1, 12, '2')")
        EseguiSQL("INSERT INTO CampagneOmaggiRighe (CampagnaOmaggiTesta, CampagnaOmaggiRiga, Annullato, Articolo, Quantita, TipoRiga) VALUES (2, 1, 0, 1, 12, '2')")
        EseguiSQL("INSERT INTO CampagneOmaggiRighe (CampagnaOmaggiTesta, CampagnaOmaggiRiga, Annullato, Articolo, Quantita, TipoRiga) VALUES (2, 2, 0, 4, 1, '2')")

        modDocumenti.GiacenzaCampagneOmaggi(-1)

        Assert.Equal(1, CInt(EseguiSQL("SELECT COUNT(*) FROM CampagneOmaggiTeste WHERE Disponibile <> 0")))
        Assert.True(CBool(EseguiSQL("SELECT Disponibile FROM CampagneOmaggiTeste WHERE CampagnaOmaggiTesta = 1")))
    End Sub

    <Fact>
    Public Sub CategorieVuoteNormaliSpecialiESecondoLivello()
        EseguiSQL("INSERT INTO CategorieArticolo1 (CategoriaArticolo1, Annullato, Codice, Descrizione) VALUES (-97, 0, '-97', '*** CAMPAGNE PROMOZIONALI OMAGGI')")
        Assert.True(modDocumenti.CatArt1Empty(True))
        Assert.False(modDocumenti.CatArt1Empty(False))
        Assert.True(modDocumenti.CatArt2Empty())

        EseguiSQL("DELETE FROM CategorieArticolo1")
        EseguiSQL("INSERT INTO CategorieArticolo1 (CategoriaArticolo1, Annullato, Codice, Descrizione) VALUES (5, 0, '005', 'Bibite')")
        EseguiSQL("INSERT INTO CategorieArticolo2 (CategoriaArticolo2, Annullato, Codice, Descrizione, CategoriaArticolo1) VALUES (1, 0, '001', 'Acque', 5)")
        Assert.False(modDocumenti.CatArt1Empty(True))
        Assert.True(modDocumenti.CatArt1Empty(False))
        Assert.False(modDocumenti.CatArt2Empty())
    End Sub

End Class
