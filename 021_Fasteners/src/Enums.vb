Partial Public Class Bolt
    Public Enum BoltTypes
        ESAGONALE_NOCOLLARINO = 0
        ESAGONALE_COLLARINO
        QUADRO
        SENZA_TESTA
        SVASATA_CALOTTA_NASELLO
        SVASATA_NASELLO
        SVASATA_QUADRO
        TONDA_NASELLO
        TONDA_QUADRO
        BARRA_FILETTATA
    End Enum
End Class

Partial Public Class Screw
    Public Enum ScrewTypes
        VT_T = 0
        VT_CILINDRICA_ESAGONOINCASSATO
        VT_SVASATA_ESAGONOINCASSATO
        VT_BOTTONE_ESAGONOINCASSATO
        VT_CILINDRICA_INTAGLIO
        VT_SVASATA_INTAGLIO
        VT_SVASATA_CALOTTA_INTAGLIO
        VT_CILINDRICA_CALOTTA_CROCEPH
        VT_CILINDRICA_CALOTTA_CROCEPZ
        VT_SVASATA_CROCEPH
        VT_SVASATA_CROCEPZ
        VT_SVASATA_CALOTTA_CROCEPH
        VT_SVASATA_CALOTTA_CROCEPZ
        VT_ESAGONALEFLANGIA
        VT_TORX_CALOTTA
        VT_TORX_EXTERNAL
        VT_TORX_SVASATA
        ST_ESAGONALE_PIANA
        ST_ESAGONALE_CONICA
        ST_ESAGONALE_CILINDRICA
        ST_ESAGONALE_COPPA
        ST_INTAGLIO_PIANA
        ST_INTAGLIO_CONICA
        ST_INTAGLIO_CILINDRICA
        ST_INTAGLIO_COPPA
        PRIGIONIERE
    End Enum
End Class

Partial Public Class dlgFasteners
    ' The hole kinds as dlgAssembly numbers them (dlgAssembly.6.vb).
    Public Enum HoleType
        NOHOLE = 0
        SIMPLE = 1
        CBORE = 2
        CSINK = 3
        THREAD = 4
        THREADBLIND = 5
    End Enum
End Class

Partial Public Class dlgAssemblyGaldetec
    Public Enum HoleType
        NOHOLE = 0
        SIMPLE = 1
        CBORE = 2
        CSINK = 3
        THREAD = 4
        THREADBLIND = 5
    End Enum
End Class
