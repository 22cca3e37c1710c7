namespace CFDLib
{
    // Currency codes of the SAT catalogue c_Moneda that the code names; XXX is "no currency".
    public enum enumMoneda
    {
        XXX
    }
}
