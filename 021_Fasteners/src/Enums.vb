Partial Public Class Bolt
    Public Enum BoltTypes
        ' The dialogs' type ids (option Tags 1..10, INI sections [n], IPRO_BOM.INI type): 5 is the bar
        ' whose length is typed (dlgFasteners), 1, 2 and 4 take washers and nut (dlgAssembly).
        ESAGONALE_NOCOLLARINO = 1
        ESAGONALE_COLLARINO = 2
        SENZA_TESTA = 3
        QUADRO = 4
        BARRA_FILETTATA = 5
        TONDA_NASELLO = 6
        TONDA_QUADRO = 7
        SVASATA_NASELLO = 8
        SVASATA_CALOTTA_NASELLO = 9
        SVASATA_QUADRO = 10
    End Enum
End Class

Partial Public Class Screw
    Public Enum ScrewTypes
        ' The dialogs' type ids (option Tags 1..17): the recessed heads Screw.Anchor.vb counterbores are 1, 3,
        ' 4, 7, 10 and 13, the ones dlgAssembly gives washers are those and 17; 16 has no assembly.
        VT_CILINDRICA_ESAGONOINCASSATO = 1
        VT_SVASATA_ESAGONOINCASSATO = 2
        VT_BOTTONE_ESAGONOINCASSATO = 3
        VT_CILINDRICA_INTAGLIO = 4
        VT_SVASATA_INTAGLIO = 5
        VT_SVASATA_CALOTTA_INTAGLIO = 6
        VT_CILINDRICA_CALOTTA_CROCEPZ = 7
        VT_SVASATA_CROCEPZ = 8
        VT_SVASATA_CALOTTA_CROCEPZ = 9
        VT_CILINDRICA_CALOTTA_CROCEPH = 10
        VT_SVASATA_CROCEPH = 11
        VT_SVASATA_CALOTTA_CROCEPH = 12
        VT_TORX_EXTERNAL = 13
        VT_TORX_SVASATA = 14
        VT_TORX_CALOTTA = 15
        VT_ESAGONALEFLANGIA = 16
        VT_T = 17
    End Enum
End Class

Partial Public Class dlgFasteners
    ' The hole kinds as dlgAssembly numbers them (dlgAssembly.CustomGrids.vb).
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
