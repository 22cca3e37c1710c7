using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Reflection;




namespace ImportCore.SQL
{
    /// <summary>
    /// Maps result columns onto T's properties by exact column name; columns with no matching
    /// property are ignored.
    /// </summary>
    public class SerializeEntity<T>
    {
        public IList<T> SerializeList(string connectionString, string query, Type type)
        {
            //Define el assembly
            Assembly _info = type.Assembly;
            //Define la instancia del tipo
            //Define el tipo especifico para el cual se crea el objeto enlazado a las propiedades
            T _mode;
            //Define el tipo del objeto List
            IList<T> list = (IList<T>)Activator.CreateInstance(typeof(List<>).MakeGenericType(type));
            //Define la cadena de conexion
            SqlConnection cnn = new SqlConnection(connectionString);
            // The reader is not closed when a row throws, but disposing the connection ends it.
            try
            {

                //Obtiene el reader con los objetos solicitados
                SqlDataReader reader = GetReader(cnn, query);
                // Every row creates a new instance, so an empty result gives an empty list, never
                // null.
                while (reader.Read())
                {
                    //Crea una instancia del objeto de acuerdo al tipo solicitado
                    _mode = (T)_info.CreateInstance(type.FullName);
                    //Itera en las propiedades para asignar el valor
                    for (int i = 0; i < reader.FieldCount; i++)
                        SetProperty(reader, _mode, type, i);
                    //Agrega el objeto de tipo T a la lista de objetos
                    list.Add(_mode);
                }
                reader.Close();
                cnn.Close();
            }
            finally
            {
                if (cnn != null)
                    cnn.Dispose();
            }
            //Devuelve la lista 
            return list;
        }

        public T Serialize(string connectionString, string query, Type type)
        {
            return Serialize(connectionString, query, type, new SqlParameter[0]);
        }

        public T Serialize(string connectionString, string query, Type type, params SqlParameter[] parameters)
        {
            //Define la instancia del tipo
            Assembly _info = type.Assembly;
            //Define el tipo especifico para el cual se crea el objeto enlazado a las propiedades
            T _mode = (T)_info.CreateInstance(type.FullName);

            //Define la cadena de conexion
            using (SqlConnection cnn = new SqlConnection(connectionString))
            {

                //Obtiene el reader con el objeto solicitado
                SqlDataReader reader = GetReader(cnn, query, parameters);
                while (reader.Read())
                {
                    //Itera en las propiedades para asignar el valor
                    for (int i = 0; i < reader.FieldCount; i++)
                        SetProperty(reader, _mode, type, i);
                    // Only the first row is mapped; later rows are ignored.
                    break;
                }
                reader.Close();
                cnn.Close();
            }
            //Devuelve el objeto u objetos creados de acuerdo al parametro T enviado a la función
            return _mode;
        }

        private SqlDataReader GetReader(SqlConnection connection, string query)
        {
            return GetReader(connection, query, new SqlParameter[0]);
        }
        private SqlDataReader GetReader(SqlConnection connection, string query, SqlParameter[] parameters)
        {
            SqlCommand command = new SqlCommand(query, connection);
            command.Parameters.AddRange(parameters);
            connection.Open();
            // The reader uses the caller's connection, which must stay open until reading is done.
            return command.ExecuteReader();
        }
        private void SetProperty(SqlDataReader reader, T info, Type type, int index)
        {
            //Busca la propiedad correspondiente por nombre en el objeto, de no existir, devolvera null
            PropertyInfo prop = type.GetProperty(reader.GetName(index));
            //Obtiene el valor de la columna
            var value = reader.GetValue(index);
            //Valida que el valor no sea null o System.DBNull
            if (prop != null && value != null && !Convert.IsDBNull(value))
            {
                // Convert.ChangeType cannot target Nullable<T>, so the conversion goes to the
                // underlying type; a null there (for a non-Nullable name match) would throw.
                if (prop.PropertyType.Name.Contains("Nullable"))
                {
                    //Obtiene el tipo de dato de la propiedad
                    var _type = Nullable.GetUnderlyingType(prop.PropertyType);
                    //Setea la propiedad
                    prop.SetValue(info, Convert.ChangeType(value, _type), null);
                }
                else
                {
                    prop.SetValue(info, Convert.ChangeType(value, prop.PropertyType), null);
                }
            }
        }
    }
}
