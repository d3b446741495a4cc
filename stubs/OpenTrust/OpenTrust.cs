// Stand-in for the client of the outside e-signature server (Sage.Eb.Mandate.Sign.OpenTrust).
// No server is called: the outcome of a signing transaction is read from a folder that the machine
// setting OPENTRUST_STORE (environment variable) points at. The file <transactionId> holds the status
// on its first line and its description on the next; a file <transactionId>.pdf, when present, is the
// signed document and replaces the PDF at pdfPath.
using System;
using System.IO;

namespace Sage.Eb.Mandate.Sign
{
    public class OpenTrust
    {
        public string P12_AUTHENT_PATH { get; set; }
        public string P12_SIGN_PATH { get; set; }
        public string P12_AUTHENT_PWD { get; set; }
        public string P12_SIGN_PWD { get; set; }
        public string APPROVAL_URL_ROOT { get; set; }
        public string PSM_CONNECTOR_URL { get; set; }
        public string WORKSPACE { get; set; }
        public string APPID { get; set; }
        public string SERVID { get; set; }
        public string SPAREID { get; set; }

        public void GetResult(string pdfPath, string transactionId, ref string status, ref string description)
        {
            string store = Environment.GetEnvironmentVariable("OPENTRUST_STORE");
            if (string.IsNullOrEmpty(store))
                throw new InvalidOperationException("OPENTRUST_STORE is not set: no signature server to ask");
            string answer = Path.Combine(store, transactionId);
            if (!File.Exists(answer))
                throw new FileNotFoundException("Unknown signing transaction " + transactionId, answer);
            string[] lines = File.ReadAllLines(answer);
            status = lines.Length > 0 ? lines[0].Trim() : "";
            description = lines.Length > 1 ? lines[1] : "";
            if (File.Exists(answer + ".pdf") && (status == "APPROVED" || status == "CLOSED"))
                File.Copy(answer + ".pdf", pdfPath, true);
        }
    }
}
