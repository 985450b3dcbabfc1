/*
 * Renders a DataTable as delimited text in a StringBuilder and returns it wrapped in a
 * StringWriter. A header line of column names comes first, then one line per row, and every value,
 * including the last in a line, is followed by the delimiter. When markup is requested, the header
 * is wrapped in head tags, each row in row tags, and the rows together in body tags. The "Data" or
 * "NonData" tag set is taken from MetaTags according to the table's string form.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;

namespace Obnolix.ApiWrapper.Support
{
    public static class DataTableExtensions
    {
        /// <summary>
        /// Outer keys are matched with case, while the inner "Data"/"NonData" lookup ignores case.
        /// Each entry holds an opening tag and a closing tag.
        /// </summary>
        public static readonly Dictionary<string, Dictionary<string, string[]>> MetaTags = new Dictionary<string, Dictionary<string, string[]>>()
        {
            { "head",new Dictionary<string, string[]>(StringComparer.OrdinalIgnoreCase) { {"NonData", new []{"<head>" , "</head>" }}, { "Data", new []{ "<headData>" , "</headData>" } } } },
            { "body",new Dictionary<string, string[]>(StringComparer.OrdinalIgnoreCase) { {"NonData", new []{"<body>" , "</body>" }}, { "Data", new []{ "<bodyData>" , "</bodyData>" } } } },
            { "row", new Dictionary<string, string[]>(StringComparer.OrdinalIgnoreCase) { { "NonData", new []{"<row>" , "</row>" }}, { "Data", new []{ "<rowData>" , "</rowData>" } } } },
        };

        public static TextWriter ToCsv(this DataTable table, string delimiter, bool includeResponseMarkup )
        {

            var sw    = new StringBuilder();
            //headers.   
            int iColCount = table.Columns.Count;
            int currentRow = 0;
            
            var headers = new Dictionary<string, string[]>();
           
            // Only an exact "data" selects the Data tags; any other form, including "Data",
            // selects NonData.
            string tableName = table.ToString() == "data" ? "Data" : "NonData";

            // TryGetValue leaves headers null for a missing key, which the checks guard. All three
            // keys exist, so every array gets two tags.
            MetaTags.TryGetValue( "head", out headers );
            string[] headValues = new string[]{};
            if( headers != null ) 
                headValues = headers[tableName];
                
            MetaTags.TryGetValue( "body", out headers );
            string[] bodyValues = new string[] { };
            if( headers != null )
                bodyValues = headers[tableName];

            MetaTags.TryGetValue( "row", out headers );
            string[] rowValues = new string[] { };
            if( headers != null )
                rowValues = headers[tableName];

            // An empty table writes nothing.
            foreach (DataRow dr in table.Rows)
            {
                // Print column names on the top 
                if ( currentRow == 0 )
                {
                    // In both modes the output starts with a line break. With markup, the head
                    // opening tag follows it on the same line.
                    if ( includeResponseMarkup )
                    {
                        sw.AppendLine();
                        sw.Append( headValues[0] );
                    }
                    else
                        sw.AppendLine();
                  
                    // Every column name is written, each followed by the delimiter.
                    for (int reader = 0; reader < iColCount; reader++)
                    {
                        string value = table.Columns[reader].ColumnName;
                        sw.Append(value);
                        sw.Append(delimiter);
                    }
                    if ( includeResponseMarkup )
                    {
                        sw.AppendLine(headValues[1]);
                        sw.AppendLine(bodyValues[0]);
                    }
                    else
                        sw.AppendLine();
                }
                for (int reader = 0; reader < iColCount; reader++)
                {
                    if (includeResponseMarkup && reader == 0)
                        sw.Append(rowValues[0]);

                    // DBNull cells write nothing but their delimiter, so later values keep their
                    // columns.
                    if (!(dr[reader] is DBNull))
                        sw.Append(dr[reader]);
                    sw.Append(delimiter);

                    // Rows before the last one are closed and broken here. The last row is closed
                    // after the loop, so plain output has no final line break.
                    if (reader == iColCount - 1)
                    {
                        if (currentRow < table.Rows.Count - 1)
                        {
                            if ( includeResponseMarkup )
                                sw.Append(rowValues[1]);
                            sw.AppendLine();
                        }
                      
                    }
                   
                }
                currentRow++;
            }

            // Tracing two columns A and B, one row (1,2), delimiter "," and NonData markup gives a
            // line break, then "<head>A,B,</head>", "<body>", "<row>1,2,</row>" and "</body>" on
            // successive lines.
            if ( includeResponseMarkup && currentRow > 0 )
            {
                sw.Append( rowValues[1] );
                sw.AppendLine();
                sw.Append(bodyValues[1]);
            }

            // The StringWriter wraps the same builder, so calling ToString on it returns the whole
            // text.
            return new StringWriter(sw);
        }
    }
}
