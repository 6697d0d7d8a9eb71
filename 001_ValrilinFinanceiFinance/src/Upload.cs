/*
 * Sends a file and optional form fields in one HTTP POST whose multipart/form-data body is built
 * by hand: a text part for each field of postData, then the file part's header, the file's bytes
 * copied from disk, and a closing boundary. Cookies and any extra headers go on the request first,
 * and the server's response is handed back still open.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Text;

namespace Valrilin.Finance.iFinance
{
    /// <summary>
    /// Envia um arquivo por POST multipart/form-data, junto com os campos informados.
    /// </summary>
    public static class Upload
    {
        public static WebResponse PostFile(Uri requestUri, NameValueCollection postData, string fileName, string fileContentType, string fileFieldName, CookieContainer cookies, NameValueCollection headers)
        {
            HttpWebRequest objRequisicao = (HttpWebRequest)WebRequest.Create(requestUri);
            // Clock ticks in hex make the boundary differ between calls.
            string boundary = "----------" + DateTime.Now.Ticks.ToString("x");
            objRequisicao.Method = "POST";
            objRequisicao.ContentType = "multipart/form-data; boundary=" + boundary;
            objRequisicao.CookieContainer = cookies;
            if (headers != null) objRequisicao.Headers.Add(headers);

            StringBuilder sbCabecalho = new StringBuilder();
            if (postData != null)
            {
                foreach (string Campo in postData.Keys)
                {
                    sbCabecalho.Append("--" + boundary + "\r\nContent-Disposition: form-data; name=\"" + Campo + "\"\r\n\r\n" + postData[Campo] + "\r\n");
                }
            }
            sbCabecalho.Append("--" + boundary + "\r\nContent-Disposition: form-data; name=\"" + fileFieldName + "\"; filename=\"" + Path.GetFileName(fileName) + "\"\r\n");
            sbCabecalho.Append("Content-Type: " + (fileContentType ?? "application/octet-stream") + "\r\n\r\n");
            byte[] Cabecalho = Encoding.UTF8.GetBytes(sbCabecalho.ToString());
            // The leading CRLF ends the file's bytes, and the trailing -- marks the final
            // boundary.
            byte[] Rodape = Encoding.ASCII.GetBytes("\r\n--" + boundary + "--\r\n");

            using (Stream objStream = objRequisicao.GetRequestStream())
            {
                objStream.Write(Cabecalho, 0, Cabecalho.Length);
                using (FileStream objArquivo = File.OpenRead(fileName))
                {
                    objArquivo.CopyTo(objStream);
                }
                objStream.Write(Rodape, 0, Rodape.Length);
            }
            // Reached only after the using block has closed the request stream; an HTTP error
            // status throws WebException.
            return objRequisicao.GetResponse();
        }
    }
}
