using System;

namespace CFDLib.Entities
{
    /// <summary>
    /// Entidad que define los datos de los folios para esquemas nuevos (2.0)
    /// </summary>
    [Serializable]
    public class FoliosEntity
    {
        /// <summary>
        /// A zero here and in ApprovalYear means no approval has been loaded.
        /// </summary>
        private int m_ApprovalNumber;
        private int m_ApprovalYear;
        private long m_FirstFolio;
        private long m_LastFolio;
        /// <summary>
        /// NextFolio is stored as given. Nothing here checks that it lies between FirstFolio and
        /// LastFolio or advances it, so the caller must keep it in range.
        /// </summary>
        private long m_NextFolio;
        private string m_Rfc;
        private string m_Serie;
        private string m_SerialKey;

        /// <summary>
        /// Número de aprobación
        /// </summary>
        public int ApprovalNumber
        {
            set { m_ApprovalNumber = value; }
            get { return m_ApprovalNumber; }
        }

        /// <summary>
        /// Año de aprobación
        /// </summary>
        public int ApprovalYear
        {
            set { m_ApprovalYear = value; }
            get { return m_ApprovalYear; }
        }

        /// <summary>
        /// Primer folio
        /// </summary>
        public long FirstFolio
        {
            set { m_FirstFolio = value; }
            get { return m_FirstFolio; }
        }

        /// <summary>
        /// Último folio disponible para usar
        /// </summary>
        public long LastFolio
        {
            set { m_LastFolio = value; }
            get { return m_LastFolio; }
        }

        /// <summary>
        /// Siguiente folio
        /// </summary>
        public long NextFolio
        {
            set { m_NextFolio = value; }
            get { return m_NextFolio; }
        }

        /// <summary>
        /// RFC de la compañia
        /// </summary>
        public string Rfc
        {
            set { m_Rfc = value; }
            get { return m_Rfc; }
        }

        /// <summary>
        /// Serie del grupo de folios
        /// </summary>
        public string Serie
        {
            set { m_Serie = value; }
            get { return m_Serie; }
        }

        /// <summary>
        /// Número que identifica al grupo de folios
        /// </summary>
        public string SerialKey
        {
            set { m_SerialKey = value; }
            get { return m_SerialKey; }
        }

        /// <summary>
        /// Constructor de la clase
        /// </summary>
        public FoliosEntity()
        {
            m_ApprovalNumber = 0;
            m_ApprovalYear = 0;
            m_FirstFolio = 0;
            m_LastFolio = 0;
            m_NextFolio = 0;
            m_Rfc = "";
            m_Serie = "";
            // This assigns through the property, with the same effect as setting the field
            // directly.
            SerialKey = "";
        }
    }
}
