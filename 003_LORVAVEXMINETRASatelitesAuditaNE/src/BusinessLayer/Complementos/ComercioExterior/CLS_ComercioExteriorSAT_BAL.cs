/*
 * Supplies the SAT-specific settings that the shared foreign-trade logic in
 * CLS_gComercioExteriorBAL reads. The constructor plugs in the SAT data-access object, and the
 * overridden properties give the base class three book names, ten field-name sets and the module
 * name. VerifyFieldsComercioExterior walks the three book structures the base class builds and
 * passes each header field of their templates to DefaultBookStructure.EnsureField. The field-name
 * objects are created once per instance, and the same objects are returned on every property read.
 */
using LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Zalrevik;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.ComercioExterior
{    
    public class CLS_ComercioExteriorSAT_BAL : CLS_gComercioExteriorBAL
    {
        #region Atributos
        /// <summary>
        /// There is one field-name set per entity of the structure, and each numbered field backs
        /// the property with the same number; for example, fieldname8 is what FieldName8 returns.
        /// </summary>
        private CLS_ComercioExteriorSATFieldNames fieldname = new CLS_ComercioExteriorSATFieldNames();
        private CLS_MercanciaSATFieldNames fieldname2 = new CLS_MercanciaSATFieldNames();
        private CLS_DescripcionEspecificaSATFieldNames fieldname3 = new CLS_DescripcionEspecificaSATFieldNames();
        private CLS_EmisorSATFieldNames fieldname4 = new CLS_EmisorSATFieldNames();
        private CLS_PropietarioSATFieldNames fieldname5 = new CLS_PropietarioSATFieldNames();
        private CLS_ReceptorSATFieldNames fieldname6 = new CLS_ReceptorSATFieldNames();
        private CLS_DestinatarioSATFieldNames fieldname7 = new CLS_DestinatarioSATFieldNames();
        private CLS_DomicilioEmisorSATFieldNames fieldname8= new CLS_DomicilioEmisorSATFieldNames();
        private CLS_DomicilioReceptorSATFieldNames fieldname9 = new CLS_DomicilioReceptorSATFieldNames();
        private CLS_DomicilioDestinatarioSATFieldNames fieldname10 = new CLS_DomicilioDestinatarioSATFieldNames();
        #endregion

        #region Constructor
        public CLS_ComercioExteriorSAT_BAL()
        {
            // Stores the SAT data-access object in the base class's _ComercioExteriorDAO. Every
            // base-class operation that goes through that field then uses
            // CLS_gComercioExteriorSAT_DAL for this instance.
            _ComercioExteriorDAO = new CLS_gComercioExteriorSAT_DAL();
        }
        #endregion

        #region Propiedades
        /// <summary>
        /// The book names are fixed literals for this class, so every instance reports the same
        /// three names.
        /// </summary>
        public override string BookName
        {
            get { return "ComercioExteriorSAT"; }
        }
        public override string BookName2
        {
            get { return "ComercioExteriorMercanciaSAT"; }
        }
        public override string BookName3
        {
            get { return "MercanciaDescripcionEspecificaSAT"; }
        }
        public override CLS_ComercioExteriorInfo.FieldNames FieldName
        {
            get { return fieldname; }
        }
        public override CLS_Mercancia.FieldNames FieldName2
        {
            get { return fieldname2; }
        }
        public override CLS_DescripcionEspecifica.FieldNames FieldName3
        {
            get { return fieldname3; }
        }
        public override CLS_Emisor.FieldNames FieldName4
        {
            get { return fieldname4; }
        }
        public override CLS_Propietario.FieldNames FieldName5
        {
            get { return fieldname5; }
        }
        public override CLS_Receptor.FieldNames FieldName6
        {
            get { return fieldname6; }
        }
        public override CLS_Destinatario.FieldNames FieldName7
        {
            get { return fieldname7; }
        }
        public override CLS_DomicilioEmisor.FieldNames FieldName8
        {
            get { return fieldname8; }
        }
        public override CLS_DomicilioReceptor.FieldNames FieldName9
        {
            get { return fieldname9; }
        }
        public override CLS_DomicilioDestinatario.FieldNames FieldName10
        {
            get { return fieldname10; }
        }
        public override string Modulo
        {
            // The module name comes from the assembly's ProgramName resource rather than a
            // literal.
            get { return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.ProgramName; }
        }
        #endregion

        /// <summary>
        /// Adds to the three foreign-trade books' templates the header fields their structures hold and the
        /// templates lack (books created by an older installer).
        /// </summary>
        public void VerifyFieldsComercioExterior()
        {
            // All three structures are built from the same assembly name,
            // ChkAuditaNET.m_AssemblyName, and are visited in order: the first, then the second,
            // then the third.
            foreach (LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure structure in new[] { GetBookStructure(ChkAuditaNET.m_AssemblyName), GetBookStructure2(ChkAuditaNET.m_AssemblyName), GetBookStructure3(ChkAuditaNET.m_AssemblyName) })
                foreach (LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields field in structure.Template.Fields)
                    if (field.SectionType == 'E')
                        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.EnsureField(structure.Book.Name, field.FieldName, field.Description, field.FieldType, field.Length);
        }
    }
}
