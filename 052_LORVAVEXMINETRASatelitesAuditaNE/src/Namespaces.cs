// Namespaces that files of this library import with a using directive but take nothing from.
// An empty declaration lets those directives stand as written.

// This library's own
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.JSON { }
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.SAT.Acuse { }
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SystemProcess { }
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Common { }
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLogic.Articulo69 { }
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.ServicesLayer.BusinessLogic.ERP { }
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataAccess { }

// Libraries that are not in the repository
namespace LORVAVEX.MINETRA.Tools { }
namespace LORVAVEX.MINETRA.Core.Procesos { }
namespace LORVAVEX.MINETRA.CoreFoundation.Corp.BusinessLayer { }
namespace LORVAVEX.MINETRA.CoreFoundation.Common.Content { }
namespace LORVAVEX.CORP.RPAs.BusinessLayer { }
namespace Evrera.Logic.Clases { }
namespace Evrera.CorporateConfig { }
namespace MinetraData.SharedStructures { }
namespace MinetraCore.Classes { }
namespace Oracle.ManagedDataAccess.Client { }
