// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.ReportDocument, written from this project's callers.
using System;
using System.IO;
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
    /// <summary>
    /// A report file opened for use. The stand-in keeps the file name and the parameter values it
    /// is given; it reads no report layout and renders nothing.
    /// </summary>
    public class ReportDocument : System.ComponentModel.Component
    {
        public string FileName { get; private set; } = string.Empty;

        public Database Database { get; } = new Database();

        public Subreports Subreports { get; } = new Subreports();

        public ReportDefinition ReportDefinition { get; } = new ReportDefinition();

        public DataDefinition DataDefinition { get; } = new DataDefinition();

        public void Load(string filename, OpenReportMethod openMethod)
        {
            if (!File.Exists(filename))
                throw new FileNotFoundException("No se encontró el archivo del reporte.", filename);
            FileName = filename;
        }

        public void Load(string filename)
        {
            Load(filename, OpenReportMethod.OpenReportByDefault);
        }

        /// <summary>The parameters the report declares: those given a value so far (the stand-in reads no layout).</summary>
        public ParameterFields ParameterFields
        {
            get
            {
                ParameterFields fields = new ParameterFields();
                fields.AddRange(DataDefinition.ParameterFields);
                return fields;
            }
        }

        public PrintOptions PrintOptions { get; } = new PrintOptions();

        /// <summary>The container the report sits in (component site).</summary>
        public System.ComponentModel.ISite Site { get; set; }

        /// <summary>The stand-in renders nothing, so it sends nothing to the printer.</summary>
        public void PrintToPrinter(int nCopies, bool collated, int startPageN, int endPageN)
        {
        }

        public void SetParameterValue(string name, object val)
        {
            ParameterFieldDefinition field = DataDefinition.ParameterFields.Find(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase));
            if (field == null)
            {
                field = new ParameterFieldDefinition(name);
                DataDefinition.ParameterFields.Add(field);
            }
            field.CurrentValue = val;
        }

        /// <summary>The data the report is drawn from (kept; the stand-in draws nothing).</summary>
        public void SetDataSource(System.Data.DataSet dataSet)
        {
            dataSource = dataSet;
        }

        private System.Data.DataSet dataSource;

        /// <summary>
        /// The stand-in renders nothing: it writes an empty file where the export would go, so that
        /// the caller's job runs on.
        /// </summary>
        public void ExportToDisk(ExportFormatType formatType, string fileName)
        {
            File.WriteAllBytes(fileName, new byte[0]);
        }

        public ExportOptions ExportOptions { get; } = new ExportOptions();

        /// <summary>
        /// Exports as ExportOptions says; the stand-in renders nothing, so a disk destination gets
        /// an empty file.
        /// </summary>
        public void Export()
        {
            if (ExportOptions.ExportDestinationType == ExportDestinationType.DiskFile && ExportOptions.DestinationOptions is DiskFileDestinationOptions disk)
                File.WriteAllBytes(disk.DiskFileName, new byte[0]);
        }

        public void Close()
        {
        }
    }
}
