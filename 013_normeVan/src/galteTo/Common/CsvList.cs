using System;
using System.Collections.Generic;

namespace galteTo.Common
{
    /// <summary>
    /// CSV形式のリスト
    /// </summary>
    /// <typeparam name="T"></typeparam>
    public class CsvList<T> : List<string>
    {
        /// <summary>
        /// CSV型式のリストへ値を登録する
        /// </summary>
        /// <param name="item">リスト値</param>
        public new void Add(string item)
        {
            // Embedded quotes are doubled before wrapping, e.g. a"b is stored as "a""b".
            var csvItem = item.Replace("\"", "\"\"");

            // This hides List.Add; adding through a List<string> reference skips the quoting.
            base.Add("\"" + csvItem + "\"");       // ⇒"で囲んだ要素を追加
        }
    }
}
