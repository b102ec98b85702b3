/*
 * Converts between DataTable and JSON arrays of objects using JavaScriptSerializer. ToJson writes
 * each row as an object that maps column names to text values, and ToDataTable rebuilds a table
 * whose columns come from the first object. The length limit is raised to Int32.MaxValue in both
 * directions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Web.Script.Serialization;
using System.Collections;

namespace CommonLib
{
    public static class JsonUtil
    {
        public static DataTable JsonToDataTable(string json)
        {
            DataTable dt = json.ToDataTable();
            return dt;
        }

        public static string ToJson(this DataTable dt)
        {
            JavaScriptSerializer s = new JavaScriptSerializer();
            s.MaxJsonLength = Int32.MaxValue;
            ArrayList list = new ArrayList();
            foreach (DataRow dr in dt.Rows)
            {
                Dictionary<String, Object> dic = new Dictionary<string, Object>();
                foreach (DataColumn dc in dt.Columns)
                {
                    // Every value goes through ToStr, so numbers and dates become strings and
                    // DBNull becomes "". For example, a row with Id 1 gives {"Id":"1"}.
                    dic.Add(dc.ColumnName, dr[dc.ColumnName].ToStr());
                }
                list.Add(dic);
            }
           return s.Serialize(list);
        }

        /// <summary>
        /// Json字符串转换成DataTable
        /// </summary>
        /// <param name="json"></param>
        /// <returns></returns>
        public static DataTable ToDataTable(this string json)
        {
            DataTable dt = new DataTable();
            try
            {
                JavaScriptSerializer s = new JavaScriptSerializer();
                s.MaxJsonLength = Int32.MaxValue;
                //反序列化json序列为ArrayList类型
                ArrayList jarr = s.Deserialize<ArrayList>(json);
                if (jarr.Count > 0)
                {
                    //针对ArrayList队列中的每一个Dictionary元素
                    foreach (Dictionary<String, Object> jobj in jarr)
                    {
                        // An object with no keys ends the conversion and returns the rows added so
                        // far.
                        if (jobj.Keys.Count() == 0)
                            return dt;
                        //针对首个元素建立DataTable表模式，将Dictionary的key作为列名
                        if (dt.Columns.Count == 0)
                            foreach (String k in jobj.Keys)
                                dt.Columns.Add(k, jobj[k].GetType());

                        DataRow row = dt.NewRow();

                        //将Dictionary的键值设置到对应列的DataRow中
                        foreach (String k in jobj.Keys)
                            row[k] = jobj[k];

                        dt.Rows.Add(row); //添加到DataTable中
                    }
                }
            }
            catch
            { throw; }
            return dt;
        }

        public static string ToStr( this object s, string format = "")
        {
            string val="";
            try
            {
                // With no format the value's own ToString is used; with a format such as "N2",
                // 3.14159 becomes "3.14". Any exception, including one from a null s, yields "".
                if (format == "")
                { val = s.ToString(); }
                else {
                    val= string.Format("{0:"+format+"}",s);
                }
            }
            catch { }
            return val;
        }
    }
}
