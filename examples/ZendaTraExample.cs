// Example for 014_ZendaTra: reads the [GalviRix] section of the connect.ini beside the program and
// prints the connection string built from it, decrypting user and password with the given key.
class ZendaTraExample
{
    static void Main(string[] args)
    {
        ZendaTra.GalviRixnections.SetPassword(args[0]);
        System.Console.WriteLine(ZendaTra.GalviRixnections.GetIniData("GalviRix").ConnectionString);
    }
}
