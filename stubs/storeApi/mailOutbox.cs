// Stands in for the mail server the store's web API sends customers' mail through: each mail is
// printed on standard output and kept in listMail.
using System;
using System.Collections.Generic;

namespace storeApi
{
    public static class mailOutbox
    {
        public static List<string[]> listMail = new List<string[]>();

        public static void send(string initTo, string initSubject, string initText)
        {
            listMail.Add(new[] { initTo, initSubject, initText });
            Console.WriteLine("Mail to " + initTo + ": " + initSubject + Environment.NewLine + initText);
        }
    }
}
