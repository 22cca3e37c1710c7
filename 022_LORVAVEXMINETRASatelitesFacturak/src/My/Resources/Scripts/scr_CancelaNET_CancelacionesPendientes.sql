EXEC SP_CancelaNet_CancelacionesPendientes @TIPO, @ONLYINPROCESS, @UUIDS
