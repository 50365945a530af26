/*
 * Keeps a second static list of CLS_SolicitudInfo entries with the same operations as
 * CLS_DescargasPendientes_BAL, but in its own field, so entries added here never appear in that
 * class and the reverse. All instances of this class share the list, and each method holds the
 * list's lock while it adds, removes by object or by key, finds, counts or copies. A lookup
 * returns only the first match, or null when the list is empty or nothing matches.
 */
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    internal class CLS_ExtraccionesPendientes_BAL
    {
        /// <summary>
        /// The list is static and shared by every instance, and it is the object that each method
        /// locks on.
        /// </summary>
        public static List<CLS_SolicitudInfo> _SolicitudesSat = new List<CLS_SolicitudInfo>();

        /// <summary>
        /// Does not check for duplicates: adding the same object twice keeps two entries, and each
        /// Remove call takes out only one of them.
        /// </summary>
        public void Add(CLS_SolicitudInfo solicitudSat)
        {
            lock (_SolicitudesSat)
            {
                _SolicitudesSat.Add(solicitudSat);
            }
        }

        public void Remove(CLS_SolicitudInfo solicitudSat)
        {
            lock (_SolicitudesSat)
            {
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
                    // Matching is ordinal and case-sensitive, because string == is used, so "abc"
                    // does not remove an entry stored as "ABC".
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
                    // Entries with Id or ProjectId of zero or less can never be removed through
                    // this overload, because the positive checks fail for them.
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
                    // Returns the shared object, not a copy, so changes the caller makes to it are
                    // seen by every other user of the list.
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
                    // Matches on Id alone, so if two projects hold the same Id, the entry added
                    // earlier is returned.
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
                // Read under the lock, so the value reflects Add and Remove calls that other
                // threads have already finished.
                return _SolicitudesSat.Count;
            }
        }

        public List<CLS_SolicitudInfo> GetAll()
        {
            // Returns a copy of the shared list taken under the lock, so later changes to the shared
            // list do not affect it.
            lock (_SolicitudesSat)
            {
                return new List<CLS_SolicitudInfo>(_SolicitudesSat);
            }
        }
    }
}
