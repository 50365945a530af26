/*
 * Keeps a list of CLS_SolicitudInfo entries that belongs to one instance, because the field is not
 * static, so two instances of this class hold separate entries. Callers add entries, find them by
 * IdSolicitud, by Id, or by Id with ProjectId, remove them by the object or by one of these keys,
 * and can count, copy or clear the list. Every method locks on the list that belongs to the
 * instance, so calls on the same instance from different threads run one at a time. The class also
 * adds removal by Id alone and a Clear method.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    internal class CLS_SolicitudesPendientes_BAL
    {
        /// <summary>
        /// This is an instance field, so each instance gets its own list, and the list is also the
        /// lock object for that instance's methods.
        /// </summary>
        private List<CLS_SolicitudInfo> _SolicitudesSat = new List<CLS_SolicitudInfo>();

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
                // Uses Contains and Remove, which both compare with Equals, and removes only the
                // first equal entry.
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
                    // A null or blank argument never removes anything, because entries with a null
                    // or blank IdSolicitud are skipped before the comparison.
                    CLS_SolicitudInfo solicitudSat = _SolicitudesSat.Find(x => !string.IsNullOrWhiteSpace(x.IdSolicitud) && x.IdSolicitud == idSolicitudSat);
                    if (solicitudSat != null)
                    {
                        _SolicitudesSat.Remove(solicitudSat);
                    }
                }
            }
        }

        public void Remove(int Id)
        {
            lock (_SolicitudesSat)
            {
                if (_SolicitudesSat != null && _SolicitudesSat.Count > 0)
                {
                    // Matches on Id alone, so when several projects hold the same Id, only the
                    // entry added first is removed. An Id of zero or less never matches.
                    CLS_SolicitudInfo solicitudSat = _SolicitudesSat.Find(x => x.Id > 0 && x.Id == Id);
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
                    // Both Id and ProjectId must be positive and equal, so Remove(3, 0) removes
                    // nothing, even for an entry with Id 3 and ProjectId 0.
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
                    // Unlike Remove(string), this accepts null, so Find(null) returns the first
                    // entry whose IdSolicitud is null.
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
                    // There is no positive check, so FindById(0) can return an entry with Id 0
                    // that Remove(0) would never remove.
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
                    // Returns the first entry where both keys are equal, or null if no entry
                    // matches or the list is empty.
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
                return _SolicitudesSat.Count;
            }
        }

        public List<CLS_SolicitudInfo> GetAll()
        {
            lock (_SolicitudesSat)
            {
                // Returns a copy taken under the lock, so the caller can read it while other
                // threads change the list.
                return new List<CLS_SolicitudInfo>(_SolicitudesSat);
            }
        }

        public void Clear()
        {
            lock (_SolicitudesSat)
            {
                // Empties only this instance's list, inside the same lock that Add and Remove use,
                // and lists held by other instances stay unchanged.
                _SolicitudesSat.Clear();
            }
        }
    }
}
