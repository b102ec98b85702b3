// Small types the C# files under src/CommonLib use and no file of the first commit holds, written
// from their callers with only the members they use.
using System;
using System.Data;
using System.Data.SqlClient;
using System.Configuration;

namespace CommonLib.utils
{
    /// <summary>How a form was closed (ERPInfo.ExitResult).</summary>
    public enum ENUMCloseAction
    {
        caNone,
        caOK,
        caCancel
    }

    /// <summary>A form that a module DLL hands out (PubUtil.LoadDllForm).</summary>
    public interface IForm
    {
    }

    /// <summary>A loaded module's form, by module name (PubUtil.ModuleForms).</summary>
    public class DllModule
    {
        public string Name { get; set; }
        public IForm Form { get; set; }
    }
}

namespace CommonLib
{
    /// <summary>The database type of a field (FieldModel.DataType).</summary>
    public enum FieldType
    {
        VarChar,
        Int,
        Decimal,
        DateTime
    }

    /// <summary>How TParamsData selects the items it updates or downloads.</summary>
    public enum fmUpdateDownloadType
    {
        upByParentId,
        upByIdList
    }

    /// <summary>A procedure ThreadHelper runs on a thread of its own.</summary>
    public delegate void ThreadFun();

    /// <summary>FieldType to the SQL Server parameter type (SqlHelper).</summary>
    public static class DbTypeConverter
    {
        public static SqlDbType ConvertToSql(FieldType type)
        {
            switch (type)
            {
                case FieldType.Int: return SqlDbType.Int;
                case FieldType.Decimal: return SqlDbType.Decimal;
                case FieldType.DateTime: return SqlDbType.DateTime;
                default: return SqlDbType.VarChar;
            }
        }
    }

    /// <summary>The database settings SqlHelper connects with: the connection string named "CommonLib" in the program's configuration.</summary>
    public sealed class DBConfig
    {
        public static DBConfig Instance { get; } = new DBConfig();

        private DBConfig()
        {
        }

        public SqlConnection CreateNewConnection()
        {
            ConnectionStringSettings setting = ConfigurationManager.ConnectionStrings["CommonLib"];
            return new SqlConnection(setting == null ? string.Empty : setting.ConnectionString);
        }
    }
}
