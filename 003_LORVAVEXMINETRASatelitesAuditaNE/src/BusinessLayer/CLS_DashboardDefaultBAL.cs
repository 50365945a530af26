/*
 * Registers or refreshes the yearly Empresa vs SAT grid dashboard and returns its Id.
 * GetOrCreateEmpresaVsSATAnual looks the dashboard up by the name in EmpresaVsSATAnual, or starts
 * a new info object if none is found. It then overwrites the description and the XML layout from
 * embedded resources, builds three mandatory filter questions and passes both to the
 * internal-books dashboard layer to save.
 */
using System;
using System.Collections.Generic;

using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

using DAL = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using EO = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using CE = LORVAVEX.MINETRA.CoreFoundation.eBook;
using BAL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using IBAL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_DashboardDefaultBAL
    {
        #region Properties
        
        /// <summary>
        /// The same constant is both the lookup key and the stored Name, so the two always match.
        /// </summary>
        public const string EmpresaVsSATAnual = "eDash_EmpresaVsSATAnual";
        #endregion Properties

        #region Methods
        public Int32 GetOrCreateEmpresaVsSATAnual()
        {
            Int32 mRetVal = 0;
            CLS_MAESTRA _MAESTRADAL = new CLS_MAESTRA();
            IBAL.CLS_DashboardBAL mBL = new IBAL.CLS_DashboardBAL();

            string dashboardName = EmpresaVsSATAnual;

            // A null result or a non-positive Id counts as not found, and a fresh info object is
            // used instead.
            CLS_DashboardInfo mInfo = mBL.GetEntityObject(mBL.GetId(dashboardName));
            if (mInfo == null || mInfo.Id <= 0)
            {
                mInfo = new CLS_DashboardInfo();
            }

            mInfo.Name = dashboardName;
            mInfo.Description = "Dashboard Empresa vs SAT Anual";
            mInfo.XMLName = "Dash_EmpresaVsSATAnual.xml";
            mInfo.XMLContent = Properties.Resources.Dash_EmpresaVsSATAnual;
            mInfo.DashboardType = CLS_DashboardInfo.eDashboardType._Grid;

            // Three required filters, each compared with "=": @ANIO as a number, @ORIGEN as text
            // and @INICIALES as a CLAVE-type field.
            List<CLS_DashboardQuestionInfo> mQuestions = new List<CLS_DashboardQuestionInfo>();

            CLS_DashboardQuestionInfo mQuestion = new CLS_DashboardQuestionInfo();
            mQuestion.FilterName = "@ANIO";
            mQuestion.FilterPrompt = "Año";
            mQuestion.FieldType = "NUMERO";
            mQuestion.CompareOperator = "=";
            mQuestion.Obligatorio = true;
            mQuestions.Add(mQuestion);

            mQuestion = new CLS_DashboardQuestionInfo();
            mQuestion.FilterName = "@ORIGEN";
            mQuestion.FilterPrompt = "Origen";
            mQuestion.FieldType = "TEXTO";
            mQuestion.CompareOperator = "=";
            mQuestion.Obligatorio = true;
            mQuestions.Add(mQuestion);

            mQuestion = new CLS_DashboardQuestionInfo();
            mQuestion.FilterName = "@INICIALES";
            mQuestion.FilterPrompt = "Iniciales";
            mQuestion.FieldType = "CLAVE";
            mQuestion.CompareOperator = "=";
            mQuestion.Obligatorio = true;
            mQuestions.Add(mQuestion);

            // Save runs only when the info's UpdateByChk flag is set; otherwise nothing is
            // written.
            if (mInfo.UpdateByChk)
            {
                mRetVal = mBL.Save(mInfo, mQuestions);
            }

            // A positive Id on the object takes precedence over Save's return value. Without one,
            // the result is Save's return, or 0 when no save ran.
            if (mInfo.Id > 0)
            {
                mRetVal = mInfo.Id;
            }

            return mRetVal;
        }
        #endregion Methods
    }
}
