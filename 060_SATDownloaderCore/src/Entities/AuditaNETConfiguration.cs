/*
 * Six switches, each turning automatic import on or off for one kind of record: clients,
 * suppliers, products or workers.
 */
namespace SATDownloaderCore.Entities
{
    public class AuditaNETConfiguration
    {
        public bool AutoImportClient { get; set; }
        public bool AutoImportSupplier { get; set; }
        public bool AutoImportSupplierProduct { get; set; }
        public bool AutoImportProduct { get; set; }
        public bool AutoImportWorker { get; set; }
        public bool AutoImportWorkerProduct { get; set; }
    }
}
