// Stands in for the host of the store's web API: starts storeApiServer on 127.0.0.1 and the port
// given on the command line, with the seed file given after it (storeApiSeed.json beside it by
// default).
using System;
using System.IO;
using System.Threading;

namespace storeApi
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            int tempPort = int.Parse(args[0]);
            string tempSeedPath = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "storeApiSeed.json");
            new storeApiServer(tempPort, tempSeedPath).start();
            Console.WriteLine("storeApi answers on http://127.0.0.1:" + tempPort + "/ from " + tempSeedPath);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
