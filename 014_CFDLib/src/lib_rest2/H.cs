/*
 * Sends invoice XML to a remote stamping web service by HTTPS POST, then takes the stamp's
 * attributes out of the returned XML and splices that stamp into the original document; it also
 * posts cancellation requests as XML or JSON. The ten-out-parameter ws_rest calls the
 * six-out-parameter overload, and only when that returns an empty string does it read the stamp
 * attributes with get_xml, parse the date with str_dt and merge the stamp with add_timbre. The
 * static host field is read by ws_rest and by the first cancela_uuid overload, while config is
 * read only by ws_rest, so assigning either changes every later call. The ws_ methods report
 * failure as a non-empty message string, with an empty string meaning success.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Web;

namespace lib_rest2 {
	public class H {
		public static string hostTest = "pruebacfdi.syretia.example";
		public static string hostProd = "cfdi.syretia.example";
		/// <summary>
		/// Starts as the test host; the request URL and the URL echoed in error messages both use
		/// whatever value this holds at call time.
		/// </summary>
		public static string host = hostTest;
		public static CFDLib.Entities.ConfiguracionEntity config = null;

		/// <summary>
		/// Returns the inner call's error text, or an empty string on success; on failure the stamp
		/// outputs keep their placeholders (empty strings, 1 January 1900) while xml_tim, cadena
		/// and saldo keep what the inner call set.
		/// </summary>
		public static string ws_rest(string rfc, string pwd, string xml1, out string xml_tim, out string cadena, out int saldo, out string xml_timbrado,
							 out string uuid, out DateTime fecha_timbre, out string sello_sat, out string serie_sat)
		{

			uuid = string.Empty;
			// Same sentinel value that str_dt returns for an unparsable date, so callers can test
			// one value in both cases.
			fecha_timbre = new DateTime(1900, 1, 1);
			sello_sat = string.Empty;
			serie_sat = string.Empty;
			xml_timbrado = string.Empty;
			string err = string.Empty;

			err = ws_rest(rfc, pwd, xml1, out xml_tim, out cadena, out saldo);
			if (err != string.Empty) {
				return err;
			}
			// GET INFO FROM TFD:TimbreFiscalDigital
			uuid = get_xml(xml_tim, "UUID");
			// A missing attribute makes get_xml return an empty string, which str_dt maps to the
			// 1900 sentinel.
			fecha_timbre = str_dt(get_xml(xml_tim, "FechaTimbrado"));
			sello_sat = get_xml(xml_tim, "SelloSAT");
			serie_sat = get_xml(xml_tim, "NoCertificadoSAT");
			// Callers should check xml_timbrado: add_timbre returns an empty string when it finds
			// no insertion point, and this method does not test for it.
			xml_timbrado = add_timbre(xml1, xml_tim);

			return string.Empty;
		}

		/// <summary>
		/// On success returns an empty string with xml_tim holding the returned stamp XML;
		/// otherwise returns a message (exception text, the body of a non-OK reply, or a non-XML
		/// body with a leading @@ removed) and leaves xml_tim empty.
		/// </summary>
		public static string ws_rest(string rfc, string pwd, string xml1, out string xml_tim, out string cadena, out int saldo) {
			byte[] data;
			xml_tim = string.Empty;
			cadena = string.Empty;
			saldo = 0;
			string ret;
			HttpWebRequest request = null;
			HttpWebResponse response = null;
			ret = string.Empty;

			// Only rfc is upper-cased, after URL encoding, so its percent escapes also get
			// upper-case hex; pwd keeps its case.
			rfc = System.Web.HttpUtility.UrlEncode(rfc).ToUpper();
			pwd = System.Web.HttpUtility.UrlEncode(pwd);
			string url_full = "https://" + host + "/ws/v6?rfc=" + rfc + "&pwd=" + pwd;
			try {
				data = Encoding.UTF8.GetBytes(xml1);
				request = (HttpWebRequest)WebRequest.Create(url_full);
				request.Method = "POST";
				request.ContentType = "text/xml";
				// Timeout is in milliseconds, so 90000 is 90 seconds.
				request.Timeout = 90000;
				request.ContentLength = data.Length;
				// A proxy is used only when config is set; ProxyPort must be a valid number or
				// Convert throws and the call reports an error.
				if (config != null) {
					NetworkCredential myNetworkCredential = new NetworkCredential(config.ProxyUser, config.ProxyPassword);
					WebProxy myWebProxy = new WebProxy(config.ProxyServer, Convert.ToInt32(config.ProxyPort));
					myWebProxy.Credentials = myNetworkCredential;
					request.Proxy = myWebProxy;
				}
				using (Stream strm_request = request.GetRequestStream()) {
					strm_request.Write(data, 0, data.Length);
					strm_request.Close();
				}
				response = (HttpWebResponse)request.GetResponse();
				// Both headers are read before the body; saldo becomes 0 when the Incidencias
				// header is missing or not an integer, because char_to_num returns 0 on any parse
				// failure.
				cadena=response.GetResponseHeader("cadenaOriginal");
				ret = response.GetResponseHeader("Incidencias");
				saldo = char_to_num(ret);
				var code = response.StatusCode;
				using (StreamReader strm_response = new StreamReader(response.GetResponseStream())) {
					xml_tim = strm_response.ReadToEnd();
					strm_response.Close();
				}
				// An empty body is reported as this message whatever the status code.
				if (xml_tim == string.Empty) { return "no respone"; }
				// Only statuses that GetResponse does not throw for, such as other 2xx codes,
				// reach this check; their body becomes the error text.
				if (code != HttpStatusCode.OK) {
					ret = xml_tim;
					xml_tim = string.Empty;
					return ret;
				}
				// Only one leading space is removed before the first-character test.
				if (xml_tim[0] == ' ') {
					xml_tim = xml_tim.Substring(1);
				}
				// A body not starting with '<' is treated as an error text; for example
				// "@@Invalid" returns "Invalid", while "@@" alone is returned unchanged because
				// the strip needs more than two characters.
				if (xml_tim[0] != '<') {
					ret = xml_tim;
					xml_tim = string.Empty;
					if (ret.Length > 2 && ret[0] == '@' && ret[1] == '@') {
						ret = ret.Substring(2);
					}
					return ret;
				}
			} catch (Exception e) {
				// The log and the returned message mask the password but show the encoded rfc.
				Console.WriteLine("An error occurred while querying the URL: " + "https://" + host + "/ws/v6?rfc=" + rfc + "&pwd=***" + ". Exception: " + e.ToString());
				WebException we = e as WebException;
				// For HTTP error statuses the error response is closed without reading its body,
				// so only the exception text reaches the caller.
				if (we != null && we.Response != null) {
					we.Response.Close();
				}
				return "An error occurred while querying the URL: " + "https://" + host + "/ws/v6?rfc=" + rfc + "&pwd=***" + ". Exception: " + e.ToString();
			} finally {
				if (response != null) {
					response.Close();
				}
			}
			return string.Empty;
		}

		/// <summary>
		/// Same request and reply handling as ws_rest, but to a fixed cancellation host, with no
		/// proxy and no headers read; on success xml_acuse holds the acknowledgment XML.
		/// </summary>
		public static string ws_cancela(string rfc, string pwd, string xml1, out string xml_acuse) {
			byte[] data;
			xml_acuse = string.Empty;
			string ret;
			rfc = System.Web.HttpUtility.UrlEncode(rfc).ToUpper();
			pwd = System.Web.HttpUtility.UrlEncode(pwd);
			string url_full = "https://cancelacfdi.syretia.example/ws/v6/cancel?rfc=" + rfc + "&pwd=" + pwd;
			ret = string.Empty;
			try {
				data = Encoding.UTF8.GetBytes(xml1);
				HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url_full);
				request.Method = "POST";
				request.ContentType = "text/xml";
				request.Timeout = 90000;
				request.ContentLength = data.Length;
				Stream strm_request = request.GetRequestStream();
				strm_request.Write(data, 0, data.Length);
				strm_request.Close();
				HttpWebResponse response = (HttpWebResponse)request.GetResponse();
				HttpStatusCode code = response.StatusCode;
				StreamReader strm_response = new StreamReader(response.GetResponseStream());
				xml_acuse = strm_response.ReadToEnd();
				strm_response.Close();
				if (xml_acuse == string.Empty) { return "no respone"; }
				if (code != HttpStatusCode.OK) {
					ret = xml_acuse;
					xml_acuse = string.Empty;
					return ret;
				}
				if (xml_acuse[0] == ' ') {
					xml_acuse = xml_acuse.Substring(1);
				}
				if (xml_acuse[0] != '<') {
					ret = xml_acuse;
					xml_acuse = string.Empty;
					if (ret.Length > 2 && ret[0] == '@' && ret[1] == '@') {
						ret = ret.Substring(2);
					}
					return ret;
				}
			} catch (Exception e) {
				Console.WriteLine("An error occurred while querying the URL: " + "URL: " + "https://cancelacfdi.syretia.example/ws/v6/cancel?rfc=***&pwd=***" + ". Exception: " + e.ToString());
				WebException we = e as WebException;
				if (we != null && we.Response != null) {
					// Unlike ws_rest, the error body is read and returned when non-empty, so the
					// caller sees the service's own explanation instead of the exception text.
					using (WebResponse err_resp = we.Response)
					using (StreamReader err_reader = new StreamReader(err_resp.GetResponseStream())) {
						string body = err_reader.ReadToEnd();
						if (body != string.Empty) { return body; }
					}
				}
				return "An error occurred while querying the URL.";
			}
			return string.Empty;
		}

		/// <summary>
		/// JSON cancellation built by concatenation; only the passwords are escaped, so a quote or
		/// backslash in rfc or uuid produces invalid JSON. Returns the raw response body or an error message.
		/// </summary>
		public static string cancela_uuid(string rfc, string pwd, string uuid, string pve, byte[] key, byte[] cert) {
			string strm = string.Empty;
			byte[] bytes;
			string resp;
			// Uses the shared static host, so this follows the same test or production setting as
			// ws_rest.
			string url = "https://" + host + "/ws/v6cancelar";
			// These conversions run before the try block, so a null key or cert throws
			// ArgumentNullException to the caller instead of returning a message.
			string s_key = Convert.ToBase64String(key);
			string s_cert = Convert.ToBase64String(cert);
			string p1 = "{\"rfc\":\"" + rfc + "\",\"uuid\":\"" + uuid + "\",\"pwd\":\"" + HttpUtility.JavaScriptStringEncode(pwd) + "\",\"pwd_key\":\"" + HttpUtility.JavaScriptStringEncode(pve) + "\",\"key\":\"" + s_key + "\",\"cer\":\"" + s_cert + "\"}";

			try {
				bytes = Encoding.UTF8.GetBytes(p1);
				HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
				request.Method = "POST";
				request.ContentType = "application/json";
				request.Timeout = 90000;
				request.ContentLength = bytes.Length;
				Stream stream = request.GetRequestStream();
				stream.Write(bytes, 0, bytes.Length);
				stream.Close();
				HttpWebResponse response = (HttpWebResponse)request.GetResponse();
				HttpStatusCode code = response.StatusCode;
				StreamReader sr = new StreamReader(response.GetResponseStream());
				strm = sr.ReadToEnd();
				sr.Close();
				// Any non-empty body is returned whatever its status; statuses that GetResponse
				// throws for yield the generic message instead.
				if (strm == string.Empty) { return "no response"; }
				resp = strm;
			} catch (Exception e) {
				Console.WriteLine("An error occurred while querying the URL. " + "URL: " + url + ". Exception: " + e.ToString());
				resp = "An error occurred while querying the URL.";
			}
			return resp;
		}
		/// <summary>
		/// Chooses the test or production cancellation host from the test flag, ignoring the static
		/// host field, and sends different JSON field names than the other overload.
		/// </summary>
		public static string cancela_uuid(string user, string password,
			string rfc, string uuid, byte[] public_cert, byte[] private_key, string key_password, bool test, bool ack) {

			string host = test ? "https://pruebascancelacion.example" : "https://cancelacion.syretia.example";
			string s_pub = Convert.ToBase64String(public_cert);
			string s_pvt = Convert.ToBase64String(private_key);
			string url = host + "/api/UUIDCancelation";
			// Doubled braces are the string.Format escape for literal braces; with ack false the
			// body ends with "User":"value"} and with ack true an "ACK":"1" pair is added before
			// the closing brace.
			string json = string.Format(
				  "{{"
				+ "\"RFC\":\"{0}\""
				+ ",\"UUID\":\"{1}\""
				+ ",\"PWDWSFACT\":\"{2}\""
				+ ",\"PWDKEY\":\"{3}\""
				+ ",\"KEY\":\"{4}\""
				+ ",\"CERT\":\"{5}\""
				+ ",\"User\":\"{6}\""
				+ "{7}"
				+ "}}"
				, rfc, uuid, password, key_password, s_pvt, s_pub, user,
				(ack ? ",\"ACK\":\"1\"" : ""));
			// do_post has no exception handling, so network failures and error statuses reach the
			// caller as exceptions.
			return do_post(json, url);
		}

		/// <summary>
		/// Posts the body with the default request timeout, writes the status description to the
		/// console and returns the response body as text.
		/// </summary>
		private static string do_post(string json, string url) {
			WebRequest request = WebRequest.Create(url);
			request.Method = "POST";
			byte[] bjson = Encoding.UTF8.GetBytes(json);
			request.ContentType = "text/xml";
			request.ContentLength = bjson.Length;
			Stream request_stream = request.GetRequestStream();
			request_stream.Write(bjson, 0, bjson.Length);
			request_stream.Close();
			WebResponse response = request.GetResponse();
			string desc = ((HttpWebResponse)response).StatusDescription;
			Console.WriteLine(desc);

			Stream strm_resp = response.GetResponseStream();
			StreamReader sr = new StreamReader(strm_resp);
			string resp = sr.ReadToEnd();
            sr.Close();
			strm_resp.Close();
			response.Close();
			return resp;
		}

		#region miscelaneos
		// string has to look like <.... UUID="content"
		public static string get_xml(string xml1, string nodo) {
			string answer = string.Empty;
			int i = xml1.IndexOf(nodo);
			if (i < 0) {
				return string.Empty;
			}
			while (i < xml1.Length) { if (xml1[i] == '"') break; i++; }
			// Steps past the opening quote; if no quote was found, i is already past the end and
			// the result stays empty.
			i++;

			for (; i < xml1.Length; i++) {
				if (xml1[i] == '"') break;
				answer += xml1[i];
			}
			return answer;
		}
		/// <summary>
		/// Returns xml1 unchanged if it is already stamped, and an empty string when no insertion
		/// point exists. Example: with no Complemento, the stamp is wrapped in one and placed just
		/// before &lt;cfdi:Addenda, or before the closing Comprobante tag when there is no Addenda.
		/// </summary>
		public static string add_timbre(string xml1, string tim_xml) {
			string answer;
			int i, j;
			try {
				if (xml1.Contains("tfd:TimbreFiscalDigital")) {
					return xml1;
				}
				if (xml1.Contains("<cfdi:Complemento>")) {
					i = xml1.IndexOf("</cfdi:Complemento>");
					if (i < 0) { return string.Empty; }
					// The stamp goes just before the closing Complemento tag, with a newline on
					// each side.
					return xml1.Substring(0, i) + "\n" + tim_xml + "\n" + xml1.Substring(i);
				}
				string str = "<cfdi:Complemento>" + tim_xml + "</cfdi:Complemento>";
				j = xml1.IndexOf("<cfdi:Addenda");
				if (j < 0) {
					j = xml1.IndexOf("</cfdi:Comprobante>");
				}
				if (j < 0) {
					return string.Empty;
				}
				answer = xml1.Substring(0, j) + "\n" + str + "\n" + xml1.Substring(j);
			} catch (Exception e) {
				answer = "exception in add_timbre:" + e.ToString();
			}
			return answer;
		}

		/// <summary>
		/// Any parse failure, including null, empty or non-numeric text, returns 0, so a result of
		/// 0 can also mean a real zero.
		/// </summary>
		public static int char_to_num(string s) {
			int ret;
			try {
				int aux=int.Parse(s);
				ret = aux;
			} catch (Exception) {
				int aux = 0;
				ret = aux;
			}
			return ret;
		}
		// may return default year 1900 in case of format error 
		public static DateTime str_dt(string s) {
			DateTime error_date = new DateTime(1900, 1, 1, 0, 0, 0);
			if (s == string.Empty) {
				return error_date;
			}
			// A full yyyy-MM-ddTHH:mm:ss value is 19 characters, so anything shorter than 18 is
			// rejected at once.
			if (s.Length < 18) {
				return error_date;
			}
			string[] elem_dates;
			int y, m, d, h, mm, ss;
			elem_dates = s.Split('T');
			if (elem_dates.Length < 2) {
				return error_date;
			}
			// When the second character of the date part is '/', a '2' is prepended; the time part
			// gets the same treatment when its second character is ':'.
			if (elem_dates[0][1] == '/') {
				elem_dates[0] = '2' + elem_dates[0];
			}
			if (elem_dates[1][1] == ':') {
				elem_dates[1] = '2' + elem_dates[1];
			}
			// Fixed offsets read year 0-3, month 5-6 and day 8-9, then hour 0-1, minute 3-4 and
			// second 6-7; separators are not checked, so yyyy/MM/dd parses the same as yyyy-MM-dd.
			int i = 0, j = 5, k = 8, l = 0, n = 3, o = 6;
			y = char_to_num(elem_dates[0].Substring(i, 4));
			m = char_to_num(elem_dates[0].Substring(j, 2));
			d = char_to_num(elem_dates[0].Substring(k, 2));
			h = char_to_num(elem_dates[1].Substring(l, 2));
			mm = char_to_num(elem_dates[1].Substring(n, 2));
			ss = char_to_num(elem_dates[1].Substring(o, 2));
			// Any part outside these ranges returns the 1900 sentinel; day 31 passes for every
			// month here.
			if (y < 1900) { return error_date; }
			if ((m < 1 || m > 12)) { return error_date; }
			if ((d < 1 || d > 31)) { return error_date; }
			if ((h < 0 || h > 24)) { return error_date; }
			if ((mm < 0 || mm > 60)) { return error_date; }
			if ((ss < 0 || ss > 60)) { return error_date; }
			return new DateTime(y, m, d, h, mm, ss);
		}
		#endregion miscelaneos
	}
}
