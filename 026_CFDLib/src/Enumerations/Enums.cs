namespace CFDLib.Enumerations {
    /// <summary>
    /// Tipos de comprobante soportados para CFDI
    /// </summary>
    public enum enumTipoDeComprobante {
        /// <summary>
        /// Comprobante fiscal de ingresos
        /// </summary>
        ingreso = 1,
        /// <summary>
        /// Comprobante fiscal de egresos
        /// </summary>
        egreso = 2,
        /// <summary>
        /// Comprobante fiscal de translado
        /// </summary>
        traslado = 3,
    }

    /// <summary>
    /// Members start at 0, unlike enumTipoDeComprobante, so an unset field reads as ISR; reordering
    /// members changes their numbers.
    /// </summary>
    public enum enumImpuestoRetencion
    {
        ISR,
        IVA,
    }

    public enum enumImpuestoTraslado
    {
        IVA,
        IEPS,
    }

    /// <summary>
    /// Numbered from 0, so an unset value reads as Traslado.
    /// </summary>
    public enum enumTipoImpuesto
    {
        Traslado,
        Retencion,
    }

    public enum enumPorcentajeImpuesto
    {
        Diez,
        Quince,
    }
}
