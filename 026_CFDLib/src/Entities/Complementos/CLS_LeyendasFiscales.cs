/*
 * Data for a fiscal legends complement: CLS_LeyendasFiscales keeps a version and a list of
 * CLS_Leyenda items, each with three text fields. The Leyendas property wraps the field _Leyenda,
 * which is null until assigned.
 */
using System;
using System.Collections.Generic;

namespace CFDLib.Entities.Complementos
{
	//https://www.buzonfiscal.com/empresas/developers/lfts
	public class CLS_Leyenda
	{
		private string _disposicionFiscal;
		private string _norma;
		private string _textoLeyenda;

		public string disposicionFiscal { get => _disposicionFiscal; set => _disposicionFiscal = value; }
		public string norma { get => _norma; set => _norma = value; }
		public string textoLeyenda { get => _textoLeyenda; set => _textoLeyenda = value; }
	}

	public class CLS_LeyendasFiscales
	{
		private string _version;
		private List<CLS_Leyenda> _Leyenda;

		public string Version { get => _version; set => _version = value; }
		public List<CLS_Leyenda> Leyendas { get => _Leyenda; set => _Leyenda = value; }
	}
}
