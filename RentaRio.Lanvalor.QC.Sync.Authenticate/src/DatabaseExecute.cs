/*
 * Runs a SQL Server stored procedure and returns all its result sets as a DataSet. QueryToDataSet
 * opens a connection and sets ARITHABORT on it. It then uses the DatabaseHelper extensions in
 * order: derive the procedure's parameters from the server, fill them by name from a plain
 * object's properties, copy each result set into a DataTable, and copy output parameters back onto
 * that same object. Most helper failures are printed rather than thrown, so one unmatched value is
 * left unset instead of aborting the call.
 */
using System.Data;
using System.Data.SqlClient;
using System.Linq;

namespace RentaRio.Lanvalor.QC.Sync.Authenticate {
    internal class DatabaseExecute {
        /// <summary>
        /// minimumConnectionTimeout can only raise the command timeout, never lower it, so the
        /// default 0 keeps SqlCommand's own default. The parameters object is read for input values
        /// and may also be written back from output parameters.
        /// </summary>
        public static DataSet QueryToDataSet(string poolConnectionString, string storedProcedureName, object parameters, int minimumConnectionTimeout = 0) {
            DataSet result;
            using (var connection = new SqlConnection(poolConnectionString)) {
                connection.Open();
                // SET options belong to the session, so this must run on the same open connection
                // as the procedure call that follows.
                SetArithAbortOn(connection);
                using (var command = new SqlCommand(storedProcedureName, connection)) {
                    command.CommandType = CommandType.StoredProcedure;
                    command.DeriveAndFillParameters(parameters);
                    if (command.CommandTimeout < minimumConnectionTimeout) {
                        command.CommandTimeout = minimumConnectionTimeout;
                    }
                    result = command.OpenDataSet();
                    // This runs after OpenDataSet has closed the reader, because SqlClient sets
                    // output parameter values only once the reader is closed.
                    parameters.FillObjectFromOutputParameters(command);
                }
                connection.Close();
            }
            return result;
        }

        /// <summary>
        /// Sent as a plain text batch on the caller's already open connection.
        /// </summary>
        private static void SetArithAbortOn(SqlConnection connection) {
            using (var command = new SqlCommand("SET ARITHABORT ON;", connection)) {
                command.CommandType = CommandType.Text;
                command.ExecuteNonQuery();
            }
        }
    }

    internal static class DatabaseHelper {
        /// <summary>
        /// Writes only to standard output: the message, then the exception's full ToString text
        /// including its stack trace.
        /// </summary>
        public static void WriteToErrLog(System.Exception ex, string message) {
            System.Console.WriteLine("ERROR: " + message);
            System.Console.WriteLine(ex.ToString());
        }

        /// <summary>
        /// Clears every parameter value to DBNull so that a property missing from the source object
        /// leaves its parameter as database NULL rather than keeping an earlier value. Failures are logged, not
        /// thrown.
        /// </summary>
        public static SqlParameterCollection Reset(this SqlParameterCollection parameters) {
            try {
                if (parameters == null) {
                    return parameters;
                }
                foreach (SqlParameter parameter in parameters) {
                    parameter.Value = System.DBNull.Value;
                }
            } catch (System.Exception ex) {
                WriteToErrLog(ex, "DataFunctions PoplulateParameters parameterName");
            }
            return parameters;
        }

        /// <summary>
        /// Asks the server for the procedure's parameter list, including the return value
        /// parameter, which needs the open connection and StoredProcedure type that QueryToDataSet
        /// sets up. If this fails, the error is printed and the command keeps its current
        /// parameters.
        /// </summary>
        public static SqlCommand DeriveParameters(this SqlCommand cmd) {
            if (cmd == null) {
                return cmd;
            }
            try {
                SqlCommandBuilder.DeriveParameters(cmd);
            } catch (System.Exception ex) {
                WriteToErrLog(ex, "DataFunctions DeriveParameters ");
            }
            return cmd;
        }

        public static object FillObjectFromOutputParameters(this object destination, SqlCommand sourceCommand) {
            try {
                if (destination == null) {
                    return destination;
                }
                if (sourceCommand.Parameters == null) {
                    return destination;
                }
                if (destination != null) {
                    var type = destination.GetType();
                    foreach (SqlParameter parameter in sourceCommand.Parameters) {
                        try {
                            if (parameter.Direction != ParameterDirection.Input) {
                                // TrimStart strips every leading @, so both @x and @@x look up
                                // property x.
                                var name = parameter.ParameterName.TrimStart('@');
                                var property = type.GetProperty(name);
                                if (property == null) {
                                    property = type.GetProperty(name, System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.IgnoreCase);
                                }
                                if ((property != null) && (property.CanWrite)) {
                                    property.SetValue(destination, parameter.Value == System.DBNull.Value ? null : parameter.Value, null);
                                }
                            }
                        } catch (System.Exception ex) {
                            WriteToErrLog(ex, "DataFunctions FillParameters read_parameter");
                        }
                    }
                }
            } catch (System.Exception ex) {
                WriteToErrLog(ex, "DataFunctions FillParameters parameterName");
            }
            return destination;
        }

        public static SqlCommand FillParameters(this SqlCommand cmd, object source) {
            try {
                if (cmd == null) {
                    return cmd;
                }
                if (cmd.Parameters != null) {
                    Reset(cmd.Parameters);
                }
                if (source != null) {
                    var type = source.GetType();
                    foreach (SqlParameter parameter in cmd.Parameters) {
                        try {
                            var name = parameter.ParameterName.TrimStart('@');
                            var property = type.GetProperty(name);
                            if (property == null) {
                                property = type.GetProperty(name, System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.IgnoreCase);
                            }
                            if ((property != null) && (property.CanRead)) {
                                parameter.Value = property.GetValue(source, null) ?? System.DBNull.Value;
                            }
                        } catch (System.Exception ex) {
                            WriteToErrLog(ex, "DataFunctions FillParameters read_parameter");
                        }
                    }
                }
            } catch (System.Exception ex) {
                WriteToErrLog(ex, "DataFunctions FillParameters parameterName");
            }
            return cmd;
        }

        /// <summary>
        /// Deriving replaces the parameter collection, so filling must come second or the filled
        /// values would be lost.
        /// </summary>
        public static SqlCommand DeriveAndFillParameters(this SqlCommand cmd, object source) {
            return cmd.DeriveParameters().FillParameters(source);
        }

        /// <summary>
        /// Builds one DataTable per result set, in order. Because the loop is do/while, the first
        /// result is always read, so a procedure returning no result set still yields one table
        /// with zero columns and rows. AcceptChanges leaves no rows marked as added.
        /// </summary>
        public static DataSet OpenDataSet(this SqlCommand cmd) {
            DataSet result = new DataSet();
            using (var reader = cmd.ExecuteReader()) {
                do {
                    DataTable dt = ReaderToDataTableStructure(reader);
                    // Read once per result set, since each set can have a different column count.
                    int fc = reader.FieldCount;
                    while (reader.Read()) {
                        dt.Rows.Add(ReaderToDataRow(reader, dt, fc));
                    }
                    dt.AcceptChanges();
                    result.Tables.Add(dt);
                }
                while (reader.NextResult());
                reader.Close();
            }
            result.AcceptChanges();
            return result;
        }

        /// <summary>
        /// A repeated column name gets _duplicate_ plus its ordinal, e.g. two Id columns at
        /// positions 0 and 3 become Id and Id_duplicate_3. This keeps columns aligned with reader
        /// ordinals so ReaderToDataRow can copy by index.
        /// </summary>
        private static DataTable ReaderToDataTableStructure(SqlDataReader reader) {
            var fc = reader.FieldCount;
            var result = new DataTable();
            for (int i = 0; i < fc; i++) {
                string columnName = reader.GetName(i);
                if (result.Columns.Contains(columnName)) {
                    columnName += "_duplicate_" + i;
                }
                result.Columns.Add(columnName, reader.GetFieldType(i));
            }
            return result;
        }

        private static DataRow ReaderToDataRow(SqlDataReader reader, DataTable dt, int fc) {
            var result = dt.NewRow();
            for (int i = 0; i < fc; i++) {
                result[i] = reader[i];
            }
            return result;
        }

    }
}
