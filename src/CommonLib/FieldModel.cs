/*
 * Carries one field as a FieldType, a name and a value kept as text. The properties only get and
 * set their backing fields with no checks, so null or mismatched values pass through unchanged.
 */
namespace CommonLib
{
    /// <summary>
    /// 字段实体类
    /// </summary>
    public class FieldModel
    {
        //字段类型
        private FieldType _DataType;
        //字段名
        private string _FiledName;
        //字段值
        private string _FiledValue;

        /// <summary>
        /// 字段类型
        /// </summary>
        public FieldType DataType
        {
            get { return _DataType; }
            set { _DataType = value; }
        }

        /// <summary>
        /// 表字段名
        /// </summary>
        public string FiledName
        {
            get { return _FiledName; }
            set { _FiledName = value; }
        }

        /// <summary>
        /// 表字段值
        /// </summary>
        public string FiledValue
        {
            get { return _FiledValue; }
            set { _FiledValue = value; }
        }
    }
}
