namespace MileVex.o.Login
{
    /// <summary>The suite's Cifrar (the VB module M_Cifrar, built into 025).</summary>
    public static class modCifrar
    {
        public static string Cifrar(string Palavra, bool isReading)
        {
            return MileVex.o.DAL.M_Cifrar.Cifrar(Palavra, isReading);
        }
    }
}
