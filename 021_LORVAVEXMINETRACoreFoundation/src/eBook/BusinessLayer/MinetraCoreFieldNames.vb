' The field names, captions, kinds and category letters of MinetraCore (LORVAVEX.CORE.FOUNDATION)
' that the individual books of EbookClass.vb lay out. That assembly is not in the repo; only the
' names used there are held.
Namespace Global.MinetraCore.v5._1._0._36.LORVAVEX.CORE.FOUNDATION
    Friend Module TemplateFieldNames
        ' Field kinds
        Friend Const TF_NOME_TIPO_ALFA As String = "ALFA"
        Friend Const TF_NOME_TIPO_ALFA_LONG As String = "ALFA_LONG"
        Friend Const TF_NOME_TIPO_CATEG As String = "CATEG"

        ' Field names (book columns)
        Friend Const TF_NOME_INTESTAZIONE As String = "INTESTAZIONE"
        Friend Const TF_NOME_NOME_CODICE_INTERNO As String = "CODICE_INTERNO"
        Friend Const TF_NOME_NOME_RAGI_SOCIA As String = "RAGI_SOCIA"
        Friend Const TF_NOME_NOME_RAGI_SOCIA_EXT As String = "RAGI_SOCIA_EXT"
        Friend Const TF_NOME_NOME_RAGIONE_SOCIALE As String = "RAGIONE_SOCIALE"
        Friend Const TF_NOME_NOME_RAGIONE_SOCIALE_2 As String = "RAGIONE_SOCIALE_2"
        Friend Const TF_NOME_RAGIONE_SOCIALE_CONF As String = "RAGIONE_SOCIALE_CONF"
        Friend Const TF_NOME_ALFA_LIBERO As String = "ALFA_LIBERO"
        Friend Const TF_NOME_ALFA_LIBERO_2 As String = "ALFA_LIBERO_2"
        Friend Const TF_NOME_ALFA_LIBERO_3 As String = "ALFA_LIBERO_3"
        Friend Const TF_NOME_ALFA_LIBERO_4 As String = "ALFA_LIBERO_4"
        Friend Const CAMPOLUNGO_DESCR_RICHIESTA As String = "DESCR_RICHIESTA"
        Friend Const CAMPOLUNGO_NOTE As String = "NOTE"
        Friend Const TF_CATEG_SERV_NOME As String = "CATEG_SERV"
        Friend Const TK_CAT_OGG_COL_NOME As String = "CAT_OGG_COL"
        Friend Const TK_SOTTO_CAT_MT_NOME As String = "SOTTO_CAT_MT"
        Friend Const TK_CAT_AGG_NOME As String = "CAT_AGG"

        ' Captions
        Friend Const TF_DESC_INT_COD_GLU As String = "Intestazione"
        Friend Const TF_DESC_NOME_CODICE_INTERNO As String = "Codice interno"
        Friend Const TF_DESC_NOME_RAGI_SOCIA As String = "Ragione sociale"
        Friend Const TF_DESC_NOME_RAGI_SOCIA_EXT As String = "Ragione sociale estesa"
        Friend Const TF_DESC_NOME_RAGIONE_SOCIALE As String = "Ragione sociale"
        Friend Const TF_DESC_NOME_RAGIONE_SOCIALE_2 As String = "Ragione sociale 2"
        Friend Const TF_DESC_NOME_RAGIONE_SOCIALE_SUP_CONF As String = "Ragione sociale di conferma"
        Friend Const TF_DESC_ALFA_LIBERO_3 As String = "Campo libero 3"
        Friend Const TF_DESC_ALFA_LIBERO_4 As String = "Campo libero 4"
        Friend Const TF_CAMPOLUNGO_DESCR_RICHIESTA As String = "Descrizione richiesta"
        Friend Const TF_CAMPOLUNGO_NOTE As String = "Note"
        Friend Const TF_CATEG_SERV_DES As String = "Categoria servizio"
        Friend Const TK_CAT_OGG_COL_DES As String = "Categoria oggetto collegato"
        Friend Const TK_SOTTO_CAT_MT_DES As String = "Sottocategoria"
        Friend Const TK_CAT_AGG_DES As String = "Categoria aggiuntiva"

        ' Category letters
        Friend Const TF_CATEG_SERV_LETTERA As String = "S"
        Friend Const TK_CAT_OGG_COL_LETTERA As String = "O"
        Friend Const TK_SOTTO_CAT_MT_LETTERA As String = "M"
        Friend Const TK_CAT_AGG_LETTERA As String = "A"
    End Module
End Namespace
