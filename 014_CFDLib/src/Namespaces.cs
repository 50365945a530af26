// Namespaces that files of this library import with a using directive but take nothing from.
// An empty declaration lets those directives stand as written.

// This library's own
namespace CFDLib.Entities.Timbrado { }
namespace CFDLib.Entities.Utilities { }
namespace CFDLib.Entities.Comunes.Complemento { }
namespace CFDLib.Entities.Complementos.Generales { }
namespace CFDLib.Entities.Cfd33.Nomina12 { }
namespace CFDLib.Entities.Cfd33.LeyendasFiscales { }
namespace CFDLib.Entities.Cfd33.Complements.Pagos10 { }
namespace CFDLib.Reportes { }
namespace CFDLib.CFDI33Comercio_Digital { }

// Libraries that are not in the repository
namespace PacUtils.Entities { }
namespace PacUtils.ComercioDigital.cfdi.rest { }
namespace PacUtils.ComercioDigital.cfdi.html { }
namespace CALDETEC.Utils { }
namespace EvreraLib.CFDIHandler { }
namespace Evrera.PACWebServices { }
namespace Cryptography.Bussines { }
