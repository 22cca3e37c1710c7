/*
 * Runs lookup queries against SQL Server for the import code: existence and id checks of a row by
 * a text key in a configurable table and column, and reads of configuration rows mapped onto DTOs.
 * The three-argument constructor sets the table and column that ExistByUUID and GetIdByUUID format
 * into their SQL, while the one-argument constructor leaves both empty. GetAgrupacionSinClasificar
 * and GetComConEncDto first call GetBloq to fetch a configuration row, then query the table named
 * by its TAB_ENC. Scalar queries go through the private ExecuteScalar, which opens a new
 * connection per call; DTO reads go through SerializeEntity.
 */
using ImportCore.Import;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;

namespace ImportCore.SQL
{
    public class CLS_LoaderQuerys
    {
        #region Fields

        /// <summary>
        /// Table and column names are formatted into the SQL text itself, not passed as parameters;
        /// both stay empty unless the three-argument constructor is used.
        /// </summary>
        private string TableName = string.Empty;
        private string FieldName = string.Empty;
        private readonly string ConnectionString = string.Empty;
        #endregion
        #region Ctors
        public CLS_LoaderQuerys(string _connectionString, string _TableName, string _FieldName)
        {
            this.ConnectionString = _connectionString;
            this.TableName = _TableName;
            this.FieldName = _FieldName;
        }
        /// <summary>
        /// Leaves TableName and FieldName empty, which is enough for GetBloq,
        /// GetAgrupacionSinClasificar and GetComConEncDto, since they take table names from the
        /// query text or from GetBloq.
        /// </summary>
        public CLS_LoaderQuerys(string ConnectionString)
        {
            this.ConnectionString = ConnectionString;
        }
        #endregion
        #region Methods
        /// <summary>
        /// Returns true when some row in TableName has FieldName equal to the key and a positive
        /// num_doc; rows with num_doc of zero or less count as absent. The T-SQL selects a bit in
        /// both branches, which comes back as a boolean, so the cast never sees null.
        /// </summary>
        public bool ExistByUUID(string _uuid)
        {
            try
            {
                string Consulta = string.Format("if exists(select num_doc from {0} where {1}=@uuid and num_doc>0) select cast(1 as bit) as [RESULTADO]; else \tselect cast(0 as bit) AS [RESULTADO]; ", this.TableName, this.FieldName);
               return   (bool)ExecuteScalar(Consulta,this.ConnectionString,30, TextParameter("@uuid", _uuid));
            }
            catch (Exception ex)
            {
                // Rethrows as a plain Exception carrying only the message, which for query
                // failures already holds the query text built by ExecuteScalar.
                throw new System.Exception(ex.Message);
            }
        }

        public int GetIdByUUID(string _uuid)
        {
            try
            {
                // With no match @num_doc stays null and isnull turns it into 0, so an absent key
                // returns 0 rather than null; with several matches the assignment select leaves
                // @num_doc holding the value from one of them.
                string Consulta = string.Format("declare @num_doc integer; select @num_doc = num_doc from {0} where {1}=@uuid and num_doc>0; if (isnull(@num_doc,0)>0) select @num_doc as [RESULTADO]; else \tselect 0 AS [RESULTADO]; ", this.TableName, this.FieldName);
                // num_doc is declared integer in the batch, so the scalar comes back as a boxed
                // int and the cast holds.
                return (int)ExecuteScalar(Consulta, this.ConnectionString,30, TextParameter("@uuid", _uuid));
            }
            catch (Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }
        /// <summary>
        /// Builds a varchar parameter; a null value becomes an empty string, so the query compares
        /// against '' instead of passing NULL.
        /// </summary>
        private static SqlParameter TextParameter(string name, string value)
        {
            return new SqlParameter(name, SqlDbType.VarChar) { Value = value ?? string.Empty };
        }
        private  object ExecuteScalar(string Query, string ConnectionString, int CommandTimeout)
        {
            return ExecuteScalar(Query, ConnectionString, CommandTimeout, new SqlParameter[0]);
        }
        /// <summary>
        /// Returns the first column of the first row, or null when the query yields no rows. An
        /// empty query or connection string throws, and every failure, including that one, is
        /// caught, written to the console and rethrown with the query text in the message.
        /// </summary>
        private  object ExecuteScalar(string Query, string ConnectionString, int CommandTimeout, params SqlParameter[] Parameters)
        {
            try
            {
                if (!string.IsNullOrEmpty(Query) && !string.IsNullOrEmpty(ConnectionString))
                {
                    using (SqlConnection cnn = new SqlConnection(ConnectionString))
                    {
                        cnn.Open();
                        using (SqlCommand cmd = new SqlCommand(Query))
                        {
                            cmd.Connection = cnn;
                            cmd.CommandTimeout = CommandTimeout;
                            // A SqlParameter can sit in only one command's collection at a time,
                            // so each call needs freshly built parameters as TextParameter
                            // supplies.
                            cmd.Parameters.AddRange(Parameters);
                            object Result = cmd.ExecuteScalar();
                            cnn.Close();
                            return Result;
                        }
                    }
                }
                else
                {
                    throw new System.Exception("No recibí los parámetros completos.");
                }
            }
            catch (Exception ex)
            {
                // Placeholder {1} is the error and {0} the query, so the message shows the error
                // first.
                var errorMessage = string.Format("Error: {1}. Al intentar ejecutar el siguiente query: {0} - SQLConnectedSchema.ExecuteScalar", Query, ex.Message);
                Console.WriteLine(errorMessage);
                throw new Exception(errorMessage);
            }
        }
        /// <summary>
        /// Runs its query through ExecuteScalar too, so it returns only the first column of the
        /// first row and takes no parameters.
        /// </summary>
        private object Execute(string Query, string ConnectionString, int CommandTimeout)
        {
            try
            {
                if (!string.IsNullOrEmpty(Query) && !string.IsNullOrEmpty(ConnectionString))
                {
                    using (SqlConnection cnn = new SqlConnection(ConnectionString))
                    {
                        cnn.Open();
                        using (SqlCommand cmd = new SqlCommand(Query))
                        {
                            cmd.Connection = cnn;
                            cmd.CommandTimeout = CommandTimeout;
                            object Result = cmd.ExecuteScalar();
                            cnn.Close();
                            return Result;
                        }
                    }
                }
                else
                {
                    throw new System.Exception("No recibí los parámetros completos.");
                }
            }
            catch (Exception ex)
            {
                var errorMessage = string.Format("Error: {1}. Al intentar ejecutar el siguiente query: {0} - SQLConnectedSchema.ExecuteScalar", Query, ex.Message);
                Console.WriteLine(errorMessage);
                throw new Exception(errorMessage);
            }
        }
        /// <summary>
        /// Loads the active (ESTATUS 'A') configuration row whose DES_BLOQ matches, joined to
        /// dbMAESTRA on CVE_BLOQ. SerializeEntity copies only the first row onto same-named
        /// properties; when nothing matches it returns a DTO with default values, not null, so
        /// TAB_ENC is then null.
        /// </summary>
        public DBConfBloqDto GetBloq(string Des_bloq)
        {
            StringBuilder Consulta = new StringBuilder();
            Consulta.AppendLine("SELECT ");
            Consulta.AppendLine("Q.CVE_BLOQ,");
            Consulta.AppendLine("DES_BLOQ,");
            Consulta.AppendLine("FOL_ACT,");
            Consulta.AppendLine("TAB_ENC,");
            Consulta.AppendLine("TAB_DET ");
            Consulta.AppendLine("FROM dbCONF_BLOQ Q ");
            Consulta.AppendLine("INNER JOIN dbMAESTRA M ON M.CVE_BLOQ = Q.CVE_BLOQ");
            Consulta.AppendLine("WHERE ");
            Consulta.AppendLine("Q.DES_BLOQ = @des_bloq ");
            Consulta.AppendLine("AND Q.ESTATUS = 'A' ");
            SerializeEntity<DBConfBloqDto> cls = new SerializeEntity<DBConfBloqDto>();
            return cls.Serialize(this.ConnectionString, Consulta.ToString(), typeof(DBConfBloqDto), TextParameter("@des_bloq", Des_bloq));
        }
        public AroupingsDto GetAgrupacionSinClasificar(string Source, string TypeCFDI)
        {
            // TAB_ENC is the book's header table name (dbMAESTRA), formatted below into FROM.
            DBConfBloqDto Bloq = GetBloq("gAgrupaciones");
            StringBuilder Consulta = new StringBuilder();
            Consulta.AppendLine("SELECT ");
            Consulta.AppendLine("TOP 1 ");
            // Aliases match AroupingsDto property names, since SerializeEntity maps by column name
            // and skips columns without a matching property.
            Consulta.AppendLine("NUM_DOC [Id], ");
            Consulta.AppendLine("Origen [Source], ");
            Consulta.AppendLine("TipoComprobante [TypeCFDI], ");
            Consulta.AppendLine("Nombre [Name] ");
            // If GetBloq found no row, TAB_ENC is null, string.Format writes nothing for it, and
            // the FROM clause has no table, so the query fails when executed.
            Consulta.AppendLine(string.Format("FROM {0} ", Bloq.TAB_ENC));
            Consulta.AppendLine("WHERE ");
            Consulta.AppendLine("Origen = @origen ");
            Consulta.AppendLine("AND TipoComprobante = @tipo_comprobante ");
            Consulta.AppendLine("AND Nombre = 'Sin clasificar' ");
            Consulta.AppendLine("AND NUM_DOC >0 ");
            SerializeEntity<AroupingsDto> cls = new SerializeEntity<AroupingsDto>();
            return cls.Serialize(this.ConnectionString, Consulta.ToString(), typeof(AroupingsDto), TextParameter("@origen", Source), TextParameter("@tipo_comprobante", TypeCFDI));
        }
        /// <summary>
        /// Lists RFC and Conn for every row with a positive NUM_DOC in the table configured under
        /// ComConENC; a table with no such rows gives an empty list.
        /// </summary>
        public IList<ComConEncDto> GetComConEncDto()
        {
            DBConfBloqDto Bloq = GetBloq("ComConENC");
            StringBuilder Consulta = new StringBuilder();
            Consulta.AppendLine("SELECT ");
            Consulta.AppendLine("RFC, ");
            Consulta.AppendLine("Conn ");
            Consulta.AppendLine(string.Format("FROM {0} ", Bloq.TAB_ENC));
            Consulta.AppendLine("WHERE ");
            Consulta.AppendLine("NUM_DOC >0 ");
            SerializeEntity<ComConEncDto> cls = new SerializeEntity<ComConEncDto>();
            return cls.SerializeList(this.ConnectionString, Consulta.ToString(), typeof(ComConEncDto));
        }
        #endregion
        #region inyecciones
        /// <summary>
        /// Doubles every single quote: "it's" becomes "it''s". Null or empty input returns an empty
        /// string.
        /// </summary>
        public static string sqlEscape(string s)
        {
            string retVal;
            int ndx;
            retVal = "";
            ndx = 0;
            if (!string.IsNullOrEmpty(s))
            {
                retVal = s;
                while (true)
                {
                    ndx = retVal.IndexOf("'", ndx);
                    if (ndx < 0)
                        break;
                    retVal = retVal.Insert(ndx, "'");
                    // Skipping two places passes both the found quote and the inserted one; for
                    // "it's" the quote is at 2, the insert makes "it''s", and the search resumes
                    // at 4, finding none.
                    ndx += 2;
                }
            }
            return retVal;
        }
        #endregion
    }
}
