/*
 * Holds local taxes: a version string, a list of RetencionLocalEntity, a list of
 * TrasladoLocalEntity and a total for each. The constructor copies General.Version into the
 * version, starts both lists empty and sets both totals to 0.0. The properties use different names
 * from their fields: RetencionesLocales and TrasladosLocales expose the lists, and
 * TotaldeRetenciones and TotaldeTraslados expose the totals.
 */
using System;
using System.Collections.Generic;

namespace CFDLib.Entities
{
    public class ImpuestosLocalesEntity
    {
        public ImpuestosLocalesEntity()
        {
            // General.Version is read once, at construction. A later change to it does not alter
            // existing instances, though the Version setter can overwrite this value.
            this.VERSION=General.Version;
            this.retenciones=new List<RetencionLocalEntity>();
            this.traslados=new List<TrasladoLocalEntity>();
            // Unlike ImpuestosEntity, these totals start at 0.0 rather than null, even though
            // their type still allows null.
            this.totalImpuestosRetenidos = 0.0;
            this.totalImpuestosTrasladados=0.0;
        }

        #region Propiedades de la entidad
        public string Version
        {
            get
            {
                return this.VERSION;
            }
            set
            {
                this.VERSION = value;
            }
        }

        public List<RetencionLocalEntity> RetencionesLocales
        {
            get
            {
                return this.retenciones;
            }
            set
            {
                this.retenciones = value;
            }
        }

        public List<TrasladoLocalEntity> TrasladosLocales
        {
            get
            {
                return this.traslados;
            }
            set
            {
                this.traslados = value;
            }
        }

        public double? TotaldeRetenciones
        {
            get
            {
                return this.totalImpuestosRetenidos;
            }
            set
            {
                this.totalImpuestosRetenidos = value;
            }
        }

        public double? TotaldeTraslados
        {
            get
            {
                return this.totalImpuestosTrasladados;
            }
            set
            {
                this.totalImpuestosTrasladados = value;
            }
        }
        #endregion
        #region Campos privados
        private string VERSION;
        private List<RetencionLocalEntity> retenciones;
        private List<TrasladoLocalEntity> traslados;
        private double? totalImpuestosRetenidos;
        private double? totalImpuestosTrasladados;
        #endregion
    }
}
