/*
 * Requires every implementer to expose a read-only complement type from
 * RetencionesEntity.TipoComplementos.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public interface IComplementoEntity
    {
        RetencionesEntity.TipoComplementos Tipo { get; }
    }
}
