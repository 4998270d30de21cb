using System;
using System.Collections.Generic;
using System.Data;
using System.Reflection;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Builds the four sample sources. Every call creates new objects, so changes made to an
    /// earlier source do not reappear after switching back.
    /// </summary>
    internal static class DataSources
    {
        /// <summary>
        /// A manifest resource name is the default namespace, then the folder path, then the file
        /// name. Renaming or moving the file changes it, and GetManifestResourceStream then returns
        /// null.
        /// </summary>
        private const string PathDataTable = "ComponentOwl.BetterListView.Samples.CSharp.Samples.DataBindSample.Resources.northwind.xml";

        /// <summary>
        /// Every branch assigns all three out parameters. A value outside the four known cases
        /// throws ApplicationException.
        /// </summary>
        public static void GetDataSource(DataSourceType dataSourceType, out object dataSource, out string displayMember, out CustomColumnInfo[] customColumns)
        {
            switch (dataSourceType)
            {
                case DataSourceType.ArrayString:
                    GetDataSourceArrayString(out dataSource, out displayMember, out customColumns);
                    break;
                case DataSourceType.ListPerson:
                    GetDataSourceListPerson(out dataSource, out displayMember, out customColumns);
                    break;
                case DataSourceType.DataTable:
                    GetDataSourceDataTable(out dataSource, out displayMember, out customColumns);
                    break;
                case DataSourceType.DataView:
                    GetDataSourceDataView(out dataSource, out displayMember, out customColumns);
                    break;
                default:
                    throw new ApplicationException(string.Format("Unknown bound object type: '{0}'.", dataSourceType));
            }
        }

        private static void GetDataSourceArrayString(out object dataSource, out string displayMember, out CustomColumnInfo[] customColumns)
        {
            // An array has a fixed size, so this source lets items be edited but never added or
            // removed.
            dataSource = new string[] { "Amoeba", "Banana", "Center", "Data", "Elephant", "Fast", "Gender" };
            // String items don't have any default display member, because the overridden ToString() 
            // method is used to show string display values. 
            displayMember = string.Empty;
            customColumns = new CustomColumnInfo[]
            {
                // String items don't have any extentions, so we use binding by member name (based on reflection)
                // and provide the string if of properties (by ommitting it field name binding is based on object
                // ToString() method - a quicker but less informative way).
                new CustomColumnInfo("Text", string.Empty), 
                // To illustrate Colum.DataProperties we specify that this column display the text length (using reflection)
                // rather than the string itself.
                new CustomColumnInfo("Text Length", "Length"), 
            };
        }

        private static void GetDataSourceListPerson(out object dataSource, out string displayMember, out CustomColumnInfo[] customColumns)
        {
            dataSource = new List<Person>(new Person[]
            {
                new Person("Lucy Linsey", 67, PersonGender.Female),
                new Person("Joshua Grant", 32, PersonGender.Male),
                new Person("Alice Bowman", 25, PersonGender.Female),
                new Person("Norman Osbourne", 52, PersonGender.Male),
                new Person("Oleg Kandinskij", 40, PersonGender.Male),
            });
            
            displayMember = "Name";
            customColumns = new CustomColumnInfo[]
            {
                new CustomColumnInfo("Person Name", "Name"),
                // To illustrate Colum.DataProperties we specify that this column display an extended property value
                // ('DisplayNameAttribute.DisplayName') rather than the indentifier property name ('Age').
                new CustomColumnInfo("Person age (years)", "Age", "Age"), 
                new CustomColumnInfo("Male/Female", "Gender"),
            };
        }

        private static void GetDataSourceDataTable(out object dataSource, out string displayMember, out CustomColumnInfo[] customColumns)
        {
            // That code reads DataSet stored as xml resource; you may not use it insread of a real database in your code.
            DataSet data= new DataSet("Northwind");
            // ReadXml infers the schema from the file; Tables[0] is the first table it defines.
            data.ReadXml(Assembly.GetExecutingAssembly().GetManifestResourceStream(PathDataTable));

            dataSource = /* Important! Cannot be used DataSet here. */ data.Tables[0];
            displayMember = "ContactName";
            customColumns = new CustomColumnInfo[]
            {
                new CustomColumnInfo("Contact title", "ContactTitle"),
                new CustomColumnInfo("Contact name", "ContactName"),
                new CustomColumnInfo("Company name", "CompanyName"),
                new CustomColumnInfo("Country", "Country"),
            };
        }

        private static void GetDataSourceDataView(out object dataSource, out string displayMember, out CustomColumnInfo[] customColumns)
        {
            DataTable data = new DataTable();
            data.Columns.Add("Code", typeof(string));
            data.Columns.Add("Name", typeof(string));
            data.Columns.Add("AspectRatio", typeof(AspectRatio));
            data.Columns.Add("PercentUsers", typeof(float));
            data.Rows.Add("XGA", "eXtended Graphics Array", AspectRatio.Ratio4_3, 5.64f);
            data.Rows.Add("XGA+", "eXtended Graphics Array Plus", AspectRatio.Ratio4_3, 1.10f);
            data.Rows.Add("WXGA", "Widescreen eXtended Graphics Array", AspectRatio.Ratio5_3, 0.61f);
            // Codes repeat: WXGA appears four times, and two of those rows differ only in
            // PercentUsers. Code is therefore not a unique key.
            data.Rows.Add("WXGA", "Widescreen eXtended Graphics Array", AspectRatio.Ratio8_5, 4.21f);
            data.Rows.Add("SXGA (UVGA)", "Super eXtended Graphics Array", AspectRatio.Ratio4_3, 1.02f);
            data.Rows.Add("SXGA", "Super eXtended Graphics Array", AspectRatio.Ratio5_4, 13.24f);
            data.Rows.Add("WXGA", "Wide XGA resolution", AspectRatio.Ratio16_9, 1.39f);
            data.Rows.Add("WXGA", "Wide XGA resolution", AspectRatio.Ratio16_9, 5.48f);
            data.Rows.Add("WSXGA", "Widescreen Super eXtended Graphics Array", AspectRatio.Ratio8_5, 9.31f);
            data.Rows.Add("HD+", "High Definition Plus", AspectRatio.Ratio16_9, 3.88f);
            data.Rows.Add("UXGA", "Ultra eXtended Graphics Array", AspectRatio.Ratio4_3, 0.95f);
            data.Rows.Add("WSXGA+", "Widescreen Super eXtended Graphics Array Plus", AspectRatio.Ratio8_5, 19.64f);
            data.Rows.Add("FullHDTV", "Full High Definition Television", AspectRatio.Ratio16_9, 21.14f);
            data.Rows.Add("WUXGA", "Widescreen Ultra eXtended Graphics Array", AspectRatio.Ratio8_5, 7.60f);

            // An enhanced column that stores displayed value used for sortign;
            // in other scenarios calculate them in 'ListView.ColumnClicked()' handler.
            data.Columns.Add("AspectRatioDisplay", typeof(string));
            // The cast needs a non-null AspectRatio in every row, which all the rows above have.
            foreach (DataRow row in data.Rows)
                row["AspectRatioDisplay"] = GetAspectRatioDisplayName((AspectRatio)row["AspectRatio"]);
                
            dataSource = /* Important! Cannot be used DataTable here. */ new DataView(data);
            displayMember = "Name";
            customColumns = new CustomColumnInfo[]
            {
                new CustomColumnInfo("Abbreviation", "Code"),
                new CustomColumnInfo("Description", "Name"),
                // That item shows a smart binding to a different 'data member', in the underlaying item, for sorting;
                // that way the sorting and sort indicator onstrained by the same column will behave as we need.
                new CustomColumnInfo("Aspect ratio", "AspectRatioDisplay", "AspectRatio"),
                new CustomColumnInfo("Users (%)", "PercentUsers", "PercentUsers")
            };
        }

        /// <summary>
        /// Any enum value without a case throws, so a new AspectRatio member needs a case here
        /// before a row uses it.
        /// </summary>
        private static string GetAspectRatioDisplayName(AspectRatio aspectRatio)
        {
            switch (aspectRatio) 
            {
                case AspectRatio.Ratio5_4:
                    return "5:4";
                case AspectRatio.Ratio4_3:
                    return "4:3";
                case AspectRatio.Ratio5_3:
                    return "5:3 (15:9)";
                case AspectRatio.Ratio8_5:
                    return "8:5 (16:10)";
                case AspectRatio.Ratio16_9:
                    return "16:9";
                default:
                    throw new ApplicationException(string.Format("Unknown aspect ratio: '{0}'.", aspectRatio));
            }
        }
    }
}
