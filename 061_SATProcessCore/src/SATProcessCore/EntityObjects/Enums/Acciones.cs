/*
 * Process step actions. Values run without gaps from 0 (Preparar) to 30 (Descartar), and
 * ErrorInterno stands apart at 999. The explicit numbers mean that reordering members keeps stored
 * values stable, while renumbering a member would change them.
 */
namespace SATProcessCore.EntityObjects.Enums
{
    public enum Acciones
    {
        Preparar = 0,
        Enviar = 1,
        Dividir = 2,
        MarcarDetenido = 3,
        Reintentar = 4,
        Verificar = 5,
        IntentarNuevo = 6,
        DeterminarError = 7,
        PrepararDescarga = 8,
        Esperar = 9,
        Descargar = 10,
        ValidarAvance = 11,
        DeterminarFalla = 12,
        MarcarDescargada = 13,
        Extraer = 14,
        ValidarAvanceExtraccion = 15,
        ReintentarAvanceExtraccion = 16,
        ReintentarDescarga = 17,
        Detener = 18,
        Importar = 19,
        MarcarExtraido = 20,
        ValidarImportacion = 21,
        MarcarImportado = 22,
        Terminar = 23,
        DeterminarFallaExtraccion = 24,
        DeterminarFallaImportacion = 25,
        ReintentarExtraccion = 26,
        ReintentarImportacion = 27,
        Recuperada = 28,
        Nada = 29,
        Descartar = 30,
        ErrorInterno = 999
    }
}
