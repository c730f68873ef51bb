// Stand-in for the report viewer control (Microsoft.Reporting.WinForms): a renderer isn't rebuilt
// here. It holds only the members that the report form calls. It reads the report definition
// (RDL) embedded under the name ReportEmbeddedResource, takes only the parameters that the
// definition declares, and on RefreshReport asks for each subreport's data through
// SubreportProcessing; it then shows the parameters and, as plain text, the rows of each data
// source whose name the subreport's definition declares. A Refresh button raises ReportRefresh.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;

namespace Microsoft.Reporting.WinForms
{
    public class ReportParameter
    {
        public ReportParameter(string name, string value)
        {
            Name = name;
            Values = new List<string> { value };
        }

        public string Name { get; private set; }
        public List<string> Values { get; private set; }
    }

    public class ReportDataSource
    {
        public ReportDataSource(string name, object dataSourceValue)
        {
            Name = name;
            Value = dataSourceValue;
        }

        public string Name { get; private set; }
        public object Value { get; private set; }
    }

    public class SubreportProcessingEventArgs : EventArgs
    {
        internal SubreportProcessingEventArgs(string reportPath)
        {
            ReportPath = reportPath;
            DataSources = new List<ReportDataSource>();
        }

        public string ReportPath { get; private set; }
        public IList<ReportDataSource> DataSources { get; private set; }
    }

    public delegate void SubreportProcessingEventHandler(object sender, SubreportProcessingEventArgs e);

    public class LocalReport
    {
        readonly Dictionary<string, string> parameters = new Dictionary<string, string>();
        string resource;

        public event SubreportProcessingEventHandler SubreportProcessing;

        /// <summary>
        /// This stub only stores the flag and renders no links; the real LocalReport uses it to
        /// decide whether hyperlinks in a report work.
        /// </summary>
        public bool EnableHyperlinks { get; set; }

        /// <summary>The name of the embedded report definition; a new one forgets the parameters.</summary>
        public string ReportEmbeddedResource
        {
            get { return resource; }
            set { resource = value; parameters.Clear(); }
        }

        static XDocument Load(string name)
        {
            foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                if (assembly.IsDynamic) continue;
                Stream stream = assembly.GetManifestResourceStream(name);
                if (stream != null) using (stream) return XDocument.Load(stream);
            }
            throw new FileNotFoundException("The report definition '" + name + "' is not embedded.");
        }

        static IEnumerable<XElement> Named(XDocument definition, string element)
        {
            return definition.Descendants().Where(e => e.Name.LocalName == element);
        }

        static string Child(XElement element, string name)
        {
            return element.Elements().Where(e => e.Name.LocalName == name).Select(e => e.Value).FirstOrDefault();
        }

        /// <summary>Rejects a parameter that the report definition doesn't declare.</summary>
        public void SetParameters(IEnumerable<ReportParameter> reportParameters)
        {
            var declared = Named(Load(resource), "ReportParameter").Select(p => (string)p.Attribute("Name")).ToList();
            foreach (ReportParameter parameter in reportParameters)
            {
                if (!declared.Contains(parameter.Name))
                    throw new ArgumentException("The report '" + resource + "' has no parameter '" + parameter.Name + "'.");
                parameters[parameter.Name] = parameter.Values.FirstOrDefault();
            }
        }

        /// <summary>The report as plain text: its parameters, then each subreport's rows.</summary>
        internal string Render()
        {
            if (resource == null) return "";
            var text = new StringBuilder();
            foreach (var parameter in parameters) text.AppendLine(parameter.Key + ": " + parameter.Value);
            string folder = resource.Substring(0, resource.LastIndexOf('.', resource.Length - ".rdlc".Length - 1) + 1);
            foreach (XElement subreport in Named(Load(resource), "Subreport"))
            {
                string name = Child(subreport, "ReportName");
                var args = new SubreportProcessingEventArgs(name);
                if (SubreportProcessing != null) SubreportProcessing(this, args);
                foreach (XElement dataSet in Named(Load(folder + name + ".rdlc"), "DataSet"))
                {
                    string dataSetName = (string)dataSet.Attribute("Name");
                    text.AppendLine().AppendLine("[" + dataSetName + "]");
                    var fields = Named(new XDocument(dataSet), "Field").Select(f => Child(f, "DataField")).ToList();
                    text.AppendLine(string.Join("\t", fields));
                    foreach (ReportDataSource source in args.DataSources.Where(s => s.Name == dataSetName))
                        foreach (DataRow row in ((DataTable)source.Value).Rows)
                            if (row.RowState != DataRowState.Deleted)
                                text.AppendLine(string.Join("\t", fields.Select(f => Convert.ToString(row[f]))));
                }
            }
            return text.ToString();
        }
    }

    public class ReportViewer : UserControl
    {
        readonly TextBox page = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill };

        public ReportViewer()
        {
            LocalReport = new LocalReport();
            var refresh = new Button { Text = "Обновить", Dock = DockStyle.Top };
            refresh.Click += (s, e) => { if (ReportRefresh != null) ReportRefresh(this, new CancelEventArgs()); };
            Controls.Add(page);
            Controls.Add(refresh);
        }

        public event CancelEventHandler ReportRefresh;

        public LocalReport LocalReport { get; private set; }
        /// <summary>
        /// These are only stored here; the real viewer uses them to collapse and size its document
        /// map pane, and this stub draws no map.
        /// </summary>
        public bool DocumentMapCollapsed { get; set; }
        public int DocumentMapWidth { get; set; }

        public void RefreshReport()
        {
            page.Text = LocalReport.Render();
            page.Select(0, 0);
        }
    }
}
