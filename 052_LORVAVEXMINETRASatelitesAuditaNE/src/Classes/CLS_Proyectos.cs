using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP;
using static LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes
{
    /// <summary>
    /// The projects the windows work on, written from AuditaNET's callers: the project that holds a company's month
    /// (the half-year columns of Temp\empresasConfig.xml, as the payroll and voucher exports read them), the selection
    /// of a project (the one the ERP payments select through: Projects.sys, then the licence service), the projects of
    /// the corporate user, the projects of Projects.sys and a project's eBook connection string.
    /// </summary>
    public class CLS_Proyectos
    {
        /// <summary>The company rules file: table COMPANIES, one row per RFC, one project id per half-year column.</summary>
        public static string CompaniesFile => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Temp", "empresasConfig.xml");

        /// <summary>
        /// Selects the project that holds the company's month and returns its eBook connection string; returns an empty
        /// string, and leaves CONFIG as it is, when no project is assigned to that month.
        /// </summary>
        public static string VerifySelectProject(int mes, int anio, string rfc)
        {
            int projectId = GetProjectId(mes, anio, rfc);
            if (projectId <= 0)
                return string.Empty;
            VerifySelectProject(projectId.ToString());
            return CONFIG.SystemConnectionString;
        }

        /// <summary>Points CONFIG's connections at the project; throws when it can't be found or reached.</summary>
        public static void VerifySelectProject(string projectId)
        {
            new CLS_PagosERP_DAL().VerifySelectProject(projectId);
        }

        /// <summary>
        /// The project assigned to the company's month in the rules file (months 1-6 in column Semestre1_year, 7-12 in
        /// Semestre2_year); 0 when there is no file, no row for the RFC or no column for the half-year.
        /// </summary>
        public static int GetProjectId(int mes, int anio, string rfc)
        {
            if (!File.Exists(CompaniesFile))
                return 0;
            DataSet companies = new DataSet();
            try
            {
                companies.ReadXml(CompaniesFile);
            }
            catch (Exception)
            {
                return 0;
            }
            if (!companies.Tables.Contains("COMPANIES") || mes < 1 || mes > 12)
                return 0;
            DataRow[] rows = companies.Tables["COMPANIES"].Select(string.Format("RFC='{0}'", (rfc ?? string.Empty).ToUpper().Replace("'", "''")));
            string column = string.Format("Semestre{0}_{1}", mes <= 6 ? 1 : 2, anio);
            if (rows.Length == 0 || !rows[0].Table.Columns.Contains(column) || rows[0][column] == DBNull.Value)
                return 0;
            return Convert.ToInt32(rows[0][column]);
        }

        /// <summary>The projects the corporate user may open (columns Id and Proyecto).</summary>
        public DataTable GetProjectsCorpByUser()
        {
            return AsProjectList(CLS_CuadresGlobales_BAL.GetProjectsWithModuleByUserInitials(), "PROJECTID", "PROJECTNAME");
        }

        /// <summary>The eBook connection string of a corporate project; empty when it is not listed.</summary>
        public string GetConnectionStringOfProject(int projectId)
        {
            return CLS_Solicitud_BAL.GetConnectionStringByProjectId(projectId);
        }

        /// <summary>The projects of Projects.sys (columns Id and Proyecto).</summary>
        public DataTable GetProjects()
        {
            DataTable projects = NewProjectList();
            List<CLS_ProjectInfo> list = new CLS_Project().DeserializeProjects();
            if (list != null)
                foreach (CLS_ProjectInfo project in list)
                    projects.Rows.Add(project.Id, project.ConfigurationName);
            return projects;
        }

        private static DataTable AsProjectList(DataTable source, string idColumn, string nameColumn)
        {
            DataTable projects = NewProjectList();
            if (source != null)
                foreach (DataRow row in source.Rows)
                    projects.Rows.Add(Convert.ToInt32(row[idColumn]), Convert.ToString(row[nameColumn]));
            return projects;
        }

        /// <summary>An empty list of projects, with the columns the windows bind to.</summary>
        private static DataTable NewProjectList()
        {
            DataTable projects = new DataTable();
            projects.Columns.Add("Id", typeof(int));
            projects.Columns.Add("Proyecto", typeof(string));
            return projects;
        }
    }
}
