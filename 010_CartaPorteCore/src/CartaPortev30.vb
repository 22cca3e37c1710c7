Imports CartaPorteCore.HelperCartaPorte
Imports EDICartaPorteCore
Imports CartaPorteCore.FEL
Imports CFDLib
Imports CartaPorteCore.CartaPorte30
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.eFacturas.Services
Imports CartaPorteCore.EDICartaPorte_SCC

#Region "CartaPorte30"
#End Region 'CartaPorte30

#Region "MercanciaFormatosIncorrectos"
#End Region 'MercanciaFormatosIncorrectos
