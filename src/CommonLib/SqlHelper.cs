/*
 * Runs SQL Server commands and returns DataSets, DataTables, adapters, readers, scalars or
 * affected-row counts, and also builds parameterized UPDATE and INSERT statements and a log
 * insert. Most calls go through PrepareCommand, which opens the shared static connection conn if
 * needed, applies CommandTimeout, sets the text and type, and appends the caller's parameters, so
 * conn must be assigned before those methods run. ExecuteDataSetForThread and the two-argument
 * ExecuteReader use PrepareCommandForThread instead, which gives each command its own connection
 * from DBConfig.Instance. CommandTimeout is read once from p_systemtab by setCommandTimeout when a
 * derived instance is constructed.
 */
namespace CommonLib
{
    using System;
    using System.Collections;
    using System.Data;
    using System.Data.SqlClient;
    using System.Collections.Generic;    

    /// <summary>
    /// Every member is static; the protected constructor exists so that creating any derived
    /// instance triggers the timeout lookup.
    /// </summary>
    public abstract class SqlHelper
    {
        /// <summary>
        /// Shared connection used by every method that calls PrepareCommand or passes conn
        /// directly; PrepareCommand opens it and no method here calls Close on it, and a null value
        /// makes those methods throw.
        /// </summary>
        public static SqlConnection conn;
        /// <summary>
        /// Seconds copied onto each prepared command; 0, the starting value, is what
        /// setCommandTimeout checks for, and SqlCommand treats 0 as no time limit.
        /// </summary>
        public static int CommandTimeout = 0;
        /// <summary>
        /// Put before generated parameter names in Update and GetAddParameters; Add and AddLogTab
        /// write a literal "@" in their SQL text, so their placeholders only match these names
        /// while the prefix stays "@".
        /// </summary>
        public static string ParameterPrefix = "@";

        /// <summary>
        /// Calls setCommandTimeout on every construction; it only queries the database while
        /// CommandTimeout is still 0, so later instances skip the lookup.
        /// </summary>
        protected SqlHelper()
        {
            // 设置handle的CommandTimeout
            setCommandTimeout();
        }

        /// <summary>
        /// 通过connection、SQL语句字符串执行SqlDataAdapter，返回执行后的对象
        /// </summary>
        public static SqlDataAdapter ExecuteAdapter(CommandType cmdType, string cmdText, params SqlParameter[] commandParameters)
        {
            try
            {
                // The command is opened on conn and handed to the adapter as its SelectCommand
                // without being disposed, because the caller fills the adapter later and may
                // attach a SqlCommandBuilder to it, as FormBase does when saving settings.
                SqlCommand cmd = new SqlCommand();
                PrepareCommand(cmd, conn, null, cmdType, cmdText, commandParameters);
                SqlDataAdapter adapter = new SqlDataAdapter(cmd);
                return adapter;
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// 通过connection、SQL语句字符串执行SqlDataAdapter，返回执行后的对象
        /// </summary>
        public static SqlDataAdapter ExecuteAdapter(CommandType cmdType, string cmdText)
        {
            try
            {
                SqlCommand cmd = new SqlCommand();
                // Same as the parameterized overload, with no parameters added.
                PrepareCommand(cmd, conn, null, cmdType, cmdText, null);
                SqlDataAdapter adapter = new SqlDataAdapter(cmd);
                return adapter;
            }
            catch
            {
                throw;
            }
        }



        /// <summary>
        /// 执行SQL语句 返回DataTable
        /// </summary>
        public static DataTable ExecuteDataTable(string cmdText)
        {
            // Takes the first table of the DataSet that ExecuteDataSet(string) fills under the
            // name "temp"; setCommandTimeout reads the timeout this way.
            return ExecuteDataSet(cmdText).Tables[0];
        }

        /// <summary>
        /// 通过connection、command type、SQL语句字符串、params用来代替"?"的参数执行DataSet，返回执行后的对象----SqlDbType已事先定义
        /// </summary>
        public static DataSet ExecuteDataSet(int cmdType, string cmdText, string tabName, params SqlParameter[] commandParameters)
        {
            // Maps an integer to CommandType: 4 gives StoredProcedure and 512 gives TableDirect,
            // matching those enum members' values, and any other number, such as 1 or 99, falls
            // back to Text.
            CommandType cType = CommandType.Text;
            switch (cmdType)
            {
                case 4:
                    cType = CommandType.StoredProcedure;
                    break;
                case 512:
                    cType = CommandType.TableDirect;
                    break;
            }
            return ExecuteDataSet(cType, cmdText, tabName, commandParameters);
        }

        /// <summary>
        /// 通过connection、command type、SQL语句字符串、params用来代替"?"的参数执行DataSet，返回执行后的对象----SqlDbType已事先定义
        /// </summary>
        public static DataSet ExecuteDataSet(CommandType cmdType, string cmdText, string tabName, params SqlParameter[] commandParameters)
        {
            SqlCommand cmd = new SqlCommand();
            try
            {
                PrepareCommand(cmd, conn, null, cmdType, cmdText, commandParameters);
                SqlDataAdapter da = new SqlDataAdapter(cmd);
                DataSet ds = new DataSet();
                // Fill creates or appends to a table named tabName; because PrepareCommand has
                // already opened conn, Fill leaves the shared connection open afterwards.
                da.Fill(ds, tabName);
                return ds;
            }
            catch
            {
                throw;

            }
            finally
            {
                // Disposing the command does not close conn, which later calls keep using.
                cmd.Dispose();
            }
        }
        /// <summary>
        /// 通过connection、command type、SQL语句字符串、params用来代替"?"的参数执行DataSet，返回执行后的对象----SqlDbType已事先定义
        /// </summary>
        public static DataSet ExecuteDataSet(CommandType cmdType, string cmdText, string tabName)
        {
            SqlCommand cmd = new SqlCommand();
            try
            {
                PrepareCommand(cmd, conn, null, cmdType, cmdText, null);
                SqlDataAdapter da = new SqlDataAdapter(cmd);
                DataSet ds = new DataSet();
                da.Fill(ds, tabName);
                return ds;
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// 通过connection、没有参数的SQL语句字符串执行封装后的DataSet，返回执行后的对象
        /// </summary>
        public static DataSet ExecuteDataSet(string cmdText)
        {
            SqlCommand cmd = new SqlCommand();
            try
            {
                PrepareCommand(cmd, conn, null, CommandType.Text, cmdText, null);
                SqlDataAdapter da = new SqlDataAdapter(cmd);
                DataSet ds = new DataSet();
                // The result table is always named "temp", so callers read it either by that name
                // or by index.
                da.Fill(ds, "temp");
                return ds;
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// Runs a text query on a connection of its own rather than the shared conn, so it never
        /// changes conn's state; that connection is disposed in the finally block whether the fill
        /// succeeds or throws.
        /// </summary>
        public static DataSet ExecuteDataSetForThread(string cmdText)
        {
            SqlCommand cmd = new SqlCommand();
            try
            {
                PrepareCommandForThread(cmd, null, CommandType.Text, cmdText, null);
                SqlDataAdapter da = new SqlDataAdapter(cmd);
                DataSet ds = new DataSet();
                da.Fill(ds, "temp");
                return ds;
            }
            catch
            {
                throw;
            }
            finally
            {
                // The null check covers a failure inside PrepareCommandForThread that happens
                // before the connection is assigned to the command.
                if (cmd.Connection != null)
                    cmd.Connection.Dispose();
            }
        }

        /// <summary>
        /// 执行一个带参数的存储过程，返回一个执行后的结果集
        /// </summary>
        /// <param name="procedureName">存储过程名</param>
        /// <param name="tabName">DataSet中的表名称</param>
        /// <param name="parameterNames">存储过程参数名称列表</param>
        /// <param name="parameterValues">存储过程参数值列表</param>
        /// <returns>返回执行后的DataSet(不自动打开连接)</returns>
        public static DataSet ExecuteDataSet(string procedureName, string tabName, string[] parameterNames, object[] parameterValues)
        {
            try
            {
                // Builds the stored-procedure command directly instead of through PrepareCommand,
                // so conn is not opened here and CommandTimeout is not applied; the command keeps
                // SqlCommand's default timeout.
                SqlCommand cmd = new SqlCommand(procedureName, conn);
                cmd.CommandType = CommandType.StoredProcedure;
                //2013-5-9 增加判断parameterNames和parameterValues为空时跳出组织参数
                if (parameterNames != null && parameterValues != null)
                {
                    // Pairs names and values by index and stops at the shorter array, so with
                    // three names and two values only two parameters are added; AddWithValue
                    // infers each SQL type from the value's .NET type.
                    for (int i = 0; i < parameterNames.Length && i < parameterValues.Length; ++i)
                        cmd.Parameters.AddWithValue(parameterNames[i], parameterValues[i]);
                }
                SqlDataAdapter da = new SqlDataAdapter(cmd);
                DataSet ds = new DataSet();
                // If conn is closed, Fill opens it for the fill and closes it again; if it is
                // already open, it stays open.
                da.Fill(ds, tabName);
                return ds;
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// Execute a SqlCommand (that returns no resultset) using an existing SQL Transaction 
        /// using the provided parameters.
        /// </summary>
        /// <remarks>
        /// e.g.:  
        ///  int result = ExecuteNonQuery(connString, CommandType.StoredProcedure, "PublishOrders", new SqlParameter("@prodid", 24));
        /// </remarks>
        /// <param name="connection">注意说明此方法与之前有改变，加入connection连接----an existing SQL Transaction</param>
        /// <param name="commandType"><see cref="CommandType"/> 命令类型 （存储过程, 文本）</param>
        /// <param name="commandText">存储过程名 或者 T-SQL 语句</param>
        /// <param name="commandParameters">参数组成的数组 <see cref="SqlParameter"/></param>
        /// <returns>返回受影响的行数</returns>
        public static int ExecuteNonQuery(SqlConnection connection, CommandType cmdType, string cmdText, params SqlParameter[] commandParameters)
        {
            // Runs on the connection the caller passes, opening it if needed, and returns the row
            // count that SqlCommand.ExecuteNonQuery reports.
            SqlCommand cmd = new SqlCommand();
            PrepareCommand(cmd, connection, null, cmdType, cmdText, commandParameters);
            int val = cmd.ExecuteNonQuery();
            // Clearing detaches the SqlParameter objects from this command so the caller can pass
            // the same instances to another command; a parameter that still belongs to one
            // collection cannot be added to another.
            cmd.Parameters.Clear();
            return val;
        }

        /// <summary>
        /// 支持事务处理的重载
        /// </summary>
        /// <param name="trans">sql事务</param>
        /// <param name="cmdType">存储过程 或者 文本</param>
        /// <param name="cmdText">存储过程名称 或者 T-SQL语句</param>
        /// <returns>受影响的行数 int</returns>
        public static int ExecuteNonQuery(SqlTransaction trans, CommandType cmdType, string cmdText, params SqlParameter[] commandParameters)
        {
            SqlCommand cmd = new SqlCommand();
            // The connection comes from the transaction, so the command runs inside it; commit or
            // rollback is left to the caller.
            PrepareCommand(cmd, trans.Connection, trans, cmdType, cmdText, commandParameters);
            int val = cmd.ExecuteNonQuery();
            cmd.Parameters.Clear();
            return val;
        }

        /// <summary>
        /// 执行SQL语句
        /// </summary>
        /// <param name="cmdType">存储过程 或者 文本</param>
        /// <param name="cmdText">存储过程名称 或者 T-SQL语句</param>
        /// <param name="commandParameters">参数组成的数组</param>
        /// <returns></returns>
        public static int ExecuteNonQuery(CommandType cmdType, string cmdText, params SqlParameter[] commandParameters)
        {
            SqlCommand cmd = new SqlCommand();
            // Runs on the shared conn; Update, AddLogTab and ExecuteSqlInsertImg all end up in
            // this overload.
            PrepareCommand(cmd, conn, null, cmdType, cmdText, commandParameters);
            int val = cmd.ExecuteNonQuery();
            cmd.Parameters.Clear();
            return val;
        }

        /// <summary>
        /// 执行SQL语句
        /// </summary>
        /// <param name="cmdType"></param>
        /// <param name="cmdText"></param>
        /// <returns></returns>
        public static int ExecuteNonQuery(CommandType cmdType, string cmdText)
        {
            SqlCommand cmd = new SqlCommand();
            PrepareCommand(cmd, conn, null, cmdType, cmdText, null);
            int val = cmd.ExecuteNonQuery();
            cmd.Parameters.Clear();
            return val;
        }

        /// <summary>
        /// 执行SQL语句
        /// </summary>
        /// <param name="cmdText"></param>
        /// <returns></returns>
        public static int ExecuteNonQuery(string cmdText)
        {
            SqlCommand cmd = new SqlCommand();
            PrepareCommand(cmd, conn, null, CommandType.Text, cmdText, null);
            int val = cmd.ExecuteNonQuery();
            cmd.Parameters.Clear();
            return val;
        }

        /// <summary>
        /// 返回SqlDataReader对象
        /// </summary>
        /// <param name="cmdType">存储过程 or SQL语句</param>
        /// <param name="cmdText">SQL语句</param>
        /// <param name="commandParameters">查询参数</param>
        /// <returns></returns>
        public static SqlDataReader ExecuteReader(CommandType cmdType, string cmdText, params SqlParameter[] commandParameters)
        {
            SqlCommand cmd = new SqlCommand();
            try
            {
                PrepareCommand(cmd, conn, null, cmdType, cmdText, commandParameters);
                // The reader is opened without CommandBehavior.CloseConnection, so closing it
                // leaves the shared conn open for later calls.
                SqlDataReader rdr = cmd.ExecuteReader();
                cmd.Parameters.Clear();
                return rdr;
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// 返回SqlDataReader对象
        /// </summary>
        /// <param name="cmdType">存储过程 or SQL语句</param>
        /// <param name="cmdText">SQL语句</param>
        /// <returns></returns>
        public static SqlDataReader ExecuteReader(CommandType cmdType, string cmdText)
        {
            SqlCommand cmd = new SqlCommand();
            try
            {
                // Uses a fresh connection instead of conn; CloseConnection closes that connection
                // when the caller closes or disposes the returned reader, and until then it stays
                // open.
                PrepareCommandForThread(cmd, null, cmdType, cmdText, null);
                SqlDataReader rdr = cmd.ExecuteReader(CommandBehavior.CloseConnection);
                cmd.Parameters.Clear();
                return rdr;
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// Execute a SqlCommand (that returns a 1x1 resultset) using an existing SQL Transaction 
        /// using the provided parameters.
        /// </summary>
        /// <remarks>
        /// e.g.:  
        ///  Object obj = ExecuteScalar(connString, CommandType.StoredProcedure, "PublishOrders", new SqlParameter("@prodid", 24));
        /// </remarks>
        /// <param name="connection">an existing SQL Transaction</param>
        /// <param name="commandType"><see cref="CommandType"/> 命令类型 （存储过程, 文本）</param>
        /// <param name="commandText">存储过程名 或者 T-SQL 语句</param>
        /// <param name="commandParameters">参数组成的数组 <see cref="SqlParameter"/></param>
        /// <returns>返回查询的结果集中第一行的第一列 <see cref="SqlCommand.ExecuteScalar"/></returns>
        public static Object ExecuteScalar(SqlConnection connection, CommandType cmdType, string cmdText, params SqlParameter[] commandParameters)
        {
            SqlCommand cmd = new SqlCommand();
            PrepareCommand(cmd, connection, null, cmdType, cmdText, commandParameters);
            // Returns the first column of the first row: null when there are no rows, and
            // DBNull.Value when that cell is NULL, the two cases Add checks for.
            object val = cmd.ExecuteScalar();
            cmd.Parameters.Clear();
            return val;
        }

        /// <summary>
        /// Execute a SqlCommand (that returns a 1x1 resultset) using an existing SQL Transaction 
        /// using the provided parameters.
        /// 获取查询时返回第一行第一列的结果（如：count等）
        /// </summary>
        /// <remarks>
        /// e.g.:  
        ///  Object obj = ExecuteScalar(connString, CommandType.StoredProcedure, "PublishOrders", new SqlParameter("@prodid", 24));
        /// </remarks>
        /// <param name="cmdType"><see cref="CommandType"/> 命令类型 （存储过程, 文本）</param>
        /// <param name="cmdText">存储过程名 或者 T-SQL 语句</param>
        /// <param name="commandParameters">参数组成的数组 <see cref="SqlParameter"/></param>
        /// <returns>返回查询的结果集中第一行的第一列</returns>
        public static object ExecuteScalar(CommandType cmdType, string cmdText, params SqlParameter[] commandParameters)
        {
            SqlCommand cmd = new SqlCommand();
            PrepareCommand(cmd, conn, null, cmdType, cmdText, commandParameters);
            object val = cmd.ExecuteScalar();
            cmd.Parameters.Clear();
            return val;
        }

        /// <summary>
        /// Execute a SqlCommand (that returns a 1x1 resultset) using an existing SQL Transaction 
        /// using the provided parameters.
        /// 获取查询时返回第一行第一列的结果（如：count等）
        /// </summary>
        /// <remarks>
        /// e.g.:  
        ///  Object obj = ExecuteScalar(connString, CommandType.StoredProcedure, "PublishOrders", new SqlParameter("@prodid", 24));
        /// </remarks>
        /// <param name="cmdType"><see cref="CommandType"/> 命令类型 （存储过程, 文本）</param>
        /// <param name="cmdText">存储过程名 或者 T-SQL 语句</param>
        /// <returns>返回查询的结果集中第一行的第一列</returns>
        public static object ExecuteScalar(CommandType cmdType, string cmdText)
        {
            SqlCommand cmd = new SqlCommand();
            PrepareCommand(cmd, conn, null, cmdType, cmdText, null);
            object val = cmd.ExecuteScalar();
            cmd.Parameters.Clear();
            return val;
        }

        /// <summary>
        /// 执行SQL语句前的操作 转换SQL语句为可执行的SqlCommand cmd对象
        /// </summary>
        /// <param name="cmd"></param>
        /// <param name="conn"></param>
        /// <param name="trans"></param>
        /// <param name="cmdType"></param>
        /// <param name="cmdText"></param>
        /// <param name="cmdParms"></param>
        private static void PrepareCommand(SqlCommand cmd, SqlConnection conn, SqlTransaction trans, CommandType cmdType, string cmdText, SqlParameter[] cmdParms)
        {
            // Opens only when not already open, so the shared connection is opened by the first
            // call and reused afterwards; a null connection throws here before the command is
            // touched.
            if (conn.State != ConnectionState.Open)
                conn.Open();

            cmd.Connection = conn;
            // Applies the timeout read by setCommandTimeout; while it is still 0, commands have no
            // time limit.
            cmd.CommandTimeout = CommandTimeout;
            cmd.CommandText = cmdText;

            // The transaction must belong to the same connection; only the SqlTransaction overload
            // of ExecuteNonQuery passes one.
            if (trans != null)
                cmd.Transaction = trans;

            cmd.CommandType = cmdType;

            if (cmdParms != null)
            {
                // Parameters are appended in array order; a null array, as the parameterless
                // overloads pass, adds none.
                foreach (SqlParameter parm in cmdParms)
                    cmd.Parameters.Add(parm);
            }
        }

        /// <summary>
        /// 执行SQL语句前的操作 转换SQL语句为可执行的SqlCommand cmd对象
        /// </summary>
        /// <param name="cmd"></param>
        /// <param name="conn"></param>
        /// <param name="trans"></param>
        /// <param name="cmdType"></param>
        /// <param name="cmdText"></param>
        /// <param name="cmdParms"></param>
        private static void PrepareCommandForThread(SqlCommand cmd, SqlTransaction trans, CommandType cmdType, string cmdText, SqlParameter[] cmdParms)
        {
            // Each call gets a separate connection from DBConfig.Instance that the caller's
            // command then owns: ExecuteDataSetForThread disposes it, and ExecuteReader relies on
            // CloseConnection.
            SqlConnection conn = DBConfig.Instance.CreateNewConnection();

            if (conn.State != ConnectionState.Open)
                conn.Open();

            cmd.Connection = conn;
            cmd.CommandTimeout = CommandTimeout;
            cmd.CommandText = cmdText;

            if (trans != null)
                cmd.Transaction = trans;

            cmd.CommandType = cmdType;

            if (cmdParms != null)
            {
                foreach (SqlParameter parm in cmdParms)
                    cmd.Parameters.Add(parm);
            }
        }


        /// <summary>
        /// 更新表数据(修改)
        /// </summary>
        public static int Update(string TableName, List<FieldModel> fields, string where)
        {
            // Builds "update TableName set a=@UpdateValue0,b=@UpdateValue1 where ..." from the
            // fields; TableName and where go into the SQL text as given, and only the values
            // travel as parameters.
            if (fields == null)
            {
                throw new ArgumentNullException("fields");
            }

            string sqlValues = string.Empty;
            List<SqlParameter> setParameters = new List<SqlParameter>();
            int index = 0;
            foreach (FieldModel field in fields)
            {
                //组1 name=value           //组2 name=value               //组n name=value
                // 组1                                          = value ,  组2, 组n… name = value
                string paramName = ParameterPrefix + "UpdateValue" + index;
                // Parameter names come from the position, not the column name, so each field gets
                // a distinct parameter. With fields A="x" and B=null, sqlValues becomes
                // "A=@UpdateValue0,B=@UpdateValue1," before the trailing comma is trimmed.
                sqlValues = sqlValues + field.FiledName + "=" + paramName + ",";
                // Every value is sent as VarChar whatever the field's DataType, which leaves any
                // conversion to the column type to SQL Server.
                SqlParameter para = new SqlParameter(paramName, SqlDbType.VarChar);
                // A null FiledValue becomes DBNull.Value, so the column is set to NULL instead of
                // the parameter counting as not supplied.
                para.Value = (object)field.FiledValue ?? DBNull.Value;
                setParameters.Add(para);
                index++;
            }
            //注 trim就是去掉最前边或者最后边的, 将,组1 name=value       组2 name=value,组n name=value 转换为 组1 name=value变量  ,组2, 组n… name = value变量
            sqlValues = sqlValues.Trim(',');

            // With an empty field list the set clause is empty, and the server rejects the
            // statement.
            string strSql = string.Format("update {0} set {1} where {2}", TableName, sqlValues, where);
            int appendedRows = ExecuteNonQuery(CommandType.Text, strSql.ToString(), setParameters.ToArray());
            return 1;
        }

        /// <summary>
        /// 插入表数据(新创建)
        /// </summary>
        public static int Add(string TableName, List<FieldModel> fields)
        {
            if (fields == null)
            {
                throw new ArgumentNullException("fields");
            }

            string fieldstr = string.Empty;
            foreach (FieldModel field in fields)
            {
                // Collects "@Name," entries; the same string, stripped of "@", also serves as the
                // column list.
                fieldstr = fieldstr + "@" + field.FiledName + ",";
            }
            // Trim removes the trailing comma the loop leaves.
            fieldstr = fieldstr.Trim(',');

            // With fields Name and Age this yields "insert into T(Name,Age) values
            // (@Name,@Age);select @@IDENTITY", so the insert and the identity read happen in one
            // round trip.
            string strSql = string.Format("insert into {0}({1}) values ({2});select @@IDENTITY", TableName, fieldstr.Replace("@", ""), fieldstr);
            // @@IDENTITY is the last identity value generated in the session, and GetAddParameters
            // supplies one typed parameter per placeholder.
            object obj = ExecuteScalar(CommandType.Text, strSql, GetAddParameters(fields));
            // Null or DBNull, as when the table has no identity column, yields 0; otherwise the
            // numeric identity is converted to int, which throws above Int32.MaxValue.
            if (obj == null || obj == DBNull.Value)
            {
                return 0;
            }
            else
            {
                return Convert.ToInt32(obj);
            }

        }

        /// <summary>
        /// 执行sql语句，新建图片资料表
        /// </summary>
        /// <param name="strSQL">Sql语句</param>
        /// <param name="fs">字节流（图片）</param>
        public static int ExecuteSqlInsertImg(string strSQL, byte[] fs)
        {
            // strSQL must refer to the byte array as @fs, which is sent with the Image type.
            SqlParameter myParameter = new SqlParameter("@fs", SqlDbType.Image);
            myParameter.Value = fs;
            int result = 0;
            try
            {
                // Returns the affected-row count from ExecuteNonQuery on the shared conn; a
                // SqlException goes back to the caller.
                result = ExecuteNonQuery(CommandType.Text, strSQL, myParameter);
            }
            catch (SqlException ex)
            {
                throw ex;
            }

            return result;
        }

        /// <summary>
        /// 将表数据转换成Sql通用参数化执行数据
        /// </summary>
        /// <param name="list"></param>
        /// <returns></returns>
        public static SqlParameter[] GetAddParameters(List<FieldModel> list)
        {
            // The list must not be null, or the foreach throws; an empty list gives an empty
            // array.
            ArrayList alist = new ArrayList();
            foreach (FieldModel field in list)
            {
                // Each parameter is named ParameterPrefix plus the column name, for example
                // "@Coid" for field Coid, and typed by DbTypeConverter.ConvertToSql from the
                // field's DataType; these names must match the placeholders in the SQL it is used
                // with.
                SqlParameter para = new SqlParameter(string.Format("{0}{1}", ParameterPrefix, field.FiledName), DbTypeConverter.ConvertToSql(field.DataType));
                para.IsNullable = true;
                // IsNullable together with DBNull.Value lets a null field be sent as SQL NULL.
                para.Value = (object)field.FiledValue ?? DBNull.Value;
                alist.Add(para);
            }
            // ArrayList.ToArray with typeof(SqlParameter) returns a typed array in list order, so
            // the cast to SqlParameter[] succeeds.
            return (SqlParameter[])alist.ToArray(typeof(SqlParameter));
        }

        /// <summary>
        /// 记录系统日志
        /// </summary>
        /// <param name="Coid">公司代码</param>
        /// <param name="Type">类型：delete、add、修改等</param>
        /// <param name="Content">内容(过滤敏感字，如："/、\、SELECT、INSERT等")</param>
        /// <param name="Object">操作对象</param>
        /// <param name="Operator">操作人</param>
        public static void AddLogTab(string DllCoid, string Type, string Content, string Object, string Operator)
        {
            List<FieldModel> list = new List<FieldModel>();
            // stdt, eddt and systemtmp are all filled by the server's getdate(), so only the six @
            // placeholders need parameter values.
            string sql = @"INSERT INTO P_LogTab
                           ([Coid]
                           ,[Type]
                           ,[Content]
                           ,[Object]
                           ,[stdt]
                           ,[eddt]
                           ,[Operator]
                           ,[Ws]
                           ,[systemtmp])
                     VALUES
                           (@Coid
                           ,@Type
                           ,@Content
                           ,@Object
                           ,getdate()
                           ,getdate()
                           ,@Operator
                           ,@Ws
                           ,getdate())";

            // Each FiledName must match a placeholder in the SQL above, because GetAddParameters
            // names parameters ParameterPrefix plus FiledName; all six are declared
            // FieldType.VarChar.
            list.Add(new FieldModel() { FiledName = "Coid", DataType = FieldType.VarChar, FiledValue = DllCoid });
            list.Add(new FieldModel() { FiledName = "Type", DataType = FieldType.VarChar, FiledValue = Type });
            list.Add(new FieldModel() { FiledName = "Content", DataType = FieldType.VarChar, FiledValue = Content });
            list.Add(new FieldModel() { FiledName = "Object", DataType = FieldType.VarChar, FiledValue = Object });            
            list.Add(new FieldModel() { FiledName = "Operator", DataType = FieldType.VarChar, FiledValue = Operator });            
            // Ws records the machine's host name from PubUtil.getHostName() rather than a caller
            // argument.
            list.Add(new FieldModel() { FiledName = "Ws", DataType = FieldType.VarChar, FiledValue = PubUtil.getHostName() });
            // Runs on the shared conn, so logging throws when conn is not set.
            ExecuteNonQuery(CommandType.Text, sql, GetAddParameters(list));
        }

        /// <summary>
        /// 从系统表读取CommandTimeout，读取失败时设为30
        /// </summary>
        private static void setCommandTimeout ()
        {
            try
            {
                // Queries only while the timeout is still 0; a stored value of 0 leaves it at 0,
                // so the query repeats on the next construction.
                if(CommandTimeout == 0)
                {
                    string strSql = "select command_timeout from p_systemtab";
                    // This query itself runs with CommandTimeout 0, that is with no time limit.
                    DataTable dt = ExecuteDataTable(strSql);

                    // Uses the first row only; any failure, such as no rows, a NULL or non-numeric
                    // value, or no usable connection, lands in the catch below.
                    CommandTimeout = Convert.ToInt32(dt.Rows[0]["command_timeout"]);
                }
            }
            catch(Exception)
            {
                // Falls back to 30 seconds, the same as SqlCommand's default.
                CommandTimeout = 30;
            }
        }
    }
}
