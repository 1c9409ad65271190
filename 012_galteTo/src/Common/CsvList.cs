/*
 * Stores strings as quoted CSV fields, doubling any embedded quote so each item stays a single
 * field.
 */
using System;
using System.Collections.Generic;

namespace galteTo.Common
{
    public class CsvList<T> : List<string>
    {
        /// <summary>
        /// `new` hides List.Add, so calls made through a plain List&lt;string&gt; reference skip
        /// this quoting.
        /// </summary>
        public new  void Add( string item )
        {
            // Example: a"b becomes "a""b".
            item = item.Replace( "\"", "\"\"" );
            base.Add( "\"" + item + "\"" );
        }
   }

}
