/*
 * Keeps one more static list of CLS_SolicitudInfo entries for the process, separate from the lists
 * kept by CLS_DescargasPendientes_BAL and CLS_ExtraccionesPendientes_BAL. All instances share the
 * list, and each call takes the list's lock before it adds, removes, searches, counts or copies.
 * The three Remove overloads use stricter keys than the matching Find methods: null or blank
 * strings and non-positive ids never match for removal.
 */
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    internal class CLS_ImportacionesPendientes_BAL
    {
        /// <summary>
        /// One list for the whole process, shared by all instances and used as the lock for each
        /// method.
        /// </summary>
        public static List<CLS_SolicitudInfo> _SolicitudesSat = new List<CLS_SolicitudInfo>();

        public void Add(CLS_SolicitudInfo solicitudSat)
        {
            lock (_SolicitudesSat)
            {
                // The same entry can be added more than once, and nothing here rejects a null
                // entry.
                _SolicitudesSat.Add(solicitudSat);
            }
        }

        public void Remove(CLS_SolicitudInfo solicitudSat)
        {
            lock (_SolicitudesSat)
            {
                // The Count > 0 check only skips the Contains scan when the list is empty, and the
                // result is the same without it.
                if (_SolicitudesSat != null && _SolicitudesSat.Count > 0 && _SolicitudesSat.Contains(solicitudSat))
                {
                    _SolicitudesSat.Remove(solicitudSat);
                }
            }
        }

        public void Remove(string idSolicitudSat)
        {
            lock (_SolicitudesSat)
            {
                if (_SolicitudesSat != null && _SolicitudesSat.Count > 0)
                {
                    // For example, with entries whose IdSolicitud values are "", "A" and "A",
                    // Remove("A") removes only the second entry, and Remove("") removes nothing.
                    CLS_SolicitudInfo solicitudSat = _SolicitudesSat.Find(x => !string.IsNullOrWhiteSpace(x.IdSolicitud) && x.IdSolicitud == idSolicitudSat);
                    if (solicitudSat != null)
                    {
                        _SolicitudesSat.Remove(solicitudSat);
                    }
                }
            }
        }

        public void Remove(int Id, int ProjectId)
        {
            lock (_SolicitudesSat)
            {
                if (_SolicitudesSat != null && _SolicitudesSat.Count > 0)
                {
                    // Uses the first entry in list order where all four conditions hold.
                    CLS_SolicitudInfo solicitudSat = _SolicitudesSat.Find(x => x.Id > 0 && x.Id == Id && x.ProjectId > 0 && x.ProjectId == ProjectId);
                    if (solicitudSat != null)
                    {
                        _SolicitudesSat.Remove(solicitudSat);
                    }
                }
            }
        }

        public CLS_SolicitudInfo Find(string idSolicitudSat)
        {
            lock (_SolicitudesSat)
            {
                if (_SolicitudesSat != null && _SolicitudesSat.Count > 0)
                {
                    // Returns the first entry whose IdSolicitud equals the argument under ordinal
                    // comparison, or null.
                    return _SolicitudesSat.Find(x => x.IdSolicitud == idSolicitudSat);
                }
                else
                {
                    return null;
                }
            }
        }

        public CLS_SolicitudInfo FindById(int Id)
        {
            lock (_SolicitudesSat)
            {
                if (_SolicitudesSat != null && _SolicitudesSat.Count > 0)
                {
                    // Returns the first entry with this Id, from any project.
                    return _SolicitudesSat.Find(x => x.Id == Id);
                }
                else
                {
                    return null;
                }
            }
        }

        public CLS_SolicitudInfo FindByIdAndIdProject(int Id, int IdProject)
        {
            lock (_SolicitudesSat)
            {
                if (_SolicitudesSat != null && _SolicitudesSat.Count > 0)
                {
                    // For example, FindByIdAndIdProject(7, 2) skips an entry with Id 7 and
                    // ProjectId 3 and returns the first entry with Id 7 and ProjectId 2.
                    return _SolicitudesSat.Find(x => x.Id == Id && x.ProjectId == IdProject);
                }
                else
                {
                    return null;
                }
            }
        }

        public int Count()
        {
            lock (_SolicitudesSat)
            {
                // Returns the count under the lock, so the value is read consistently with other
                // threads' changes.
                return _SolicitudesSat.Count;
            }
        }

        public List<CLS_SolicitudInfo> GetAll()
        {
            // Returns a copy taken under the lock, so later changes are not visible to the caller.
            lock (_SolicitudesSat)
            {
                return new List<CLS_SolicitudInfo>(_SolicitudesSat);
            }
        }
    }
}
