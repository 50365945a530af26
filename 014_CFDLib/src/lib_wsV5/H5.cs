/*
 * Checks the access data, RFC and UUID lengths, then posts a JSON request to the CancelarUUID
 * endpoint on wsV5.host and reports the outcome through a status code, an error text and an
 * acknowledgment. Every string value passes through jsonEsc before concatenation. The method
 * returns true only when lib_q.Q.toi of the Codigo_Estado response header yields 0.
 */
using System;
using System.IO;
using System.Net;
using System.Text;

namespace lib_wsV5 {
	public class H5 {
		/// <summary>
		/// Codes set locally: 500 bad access data, 501 bad rfc, 502 bad uuid, 100 non-OK status,
		/// 103 missing status header, 200 any exception. A null usr or uuid throws before the try
		/// block.
		/// </summary>
		public static bool getTodo(string usr, string pwd, string rfc, string uuid, string tipo,
			out string codigo, out string desc_err, out string acuse) {
			codigo = string.Empty;
			desc_err = string.Empty;
			acuse = string.Empty;
			if (usr.Length < 12 || usr.Length > 13 || pwd == string.Empty) {
				codigo = "500"; desc_err = "error en datos de acceso"; return false;
			}
			// An empty rfc skips the length check and is sent as an empty value.
			if (rfc != string.Empty) {
				if (rfc.Length < 12 || rfc.Length > 13) {
					codigo = "501"; desc_err = "error en parametro rfc"; return false;
				}
			}
			// 36 is the length of a UUID written with its four hyphens.
			if (uuid.Length != 36) {
				codigo = "502"; desc_err = "error en parametro uuid"; return false;
			}
			HttpWebResponse response = null;
			string url = wsV5.host + "/WSV5SyreTia.asmx/CancelarUUID";
			string postData = "{\"sUsuario\":\"" + jsonEsc(usr) + "\",\"sPassword\":\"" + jsonEsc(pwd) + "\"" + ",\"sRfc\":\"" + jsonEsc(rfc) + "\"," +
						"\"sUUID\":\"" + jsonEsc(uuid) + "\",\"iTipoActualizacion\":\"" + jsonEsc(tipo) + "\"}";
			try {
				byte[] data = Encoding.UTF8.GetBytes(postData);
				HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
				request.Method = "POST";
				request.ContentType = "application/json";
				request.Timeout = 90000;
				request.ContentLength = data.Length;
				Stream stream = request.GetRequestStream();
				stream.Write(data, 0, data.Length);
				stream.Close();
				response = (HttpWebResponse)request.GetResponse();
				var code = response.StatusCode;
				if (code != HttpStatusCode.OK) {
					codigo = "100"; desc_err = "str. no retornada. error:" + code.ToString(); return false;
				}
				StreamReader strm = new StreamReader(response.GetResponseStream());
				acuse = strm.ReadToEnd();
				strm.Close();
				if (response.GetResponseHeader("Codigo_Estado") == null) {
					codigo = "103";
				} else {
					codigo = response.GetResponseHeader("Codigo_Estado");
				}
				// Here codigo keeps the header value even though the call fails.
				if (acuse == string.Empty) {
					desc_err = "error en la petición, no se obtuvo respuesta"; return false;
				}
				if (lib_q.Q.toi(codigo) == 0) {
					return true;
				}
				// On a nonzero code, the body is moved into desc_err and acuse is cleared.
				desc_err = acuse;
				acuse = string.Empty;
				return false;
			} catch (Exception e) {
				codigo = "200";
				desc_err = "no se pudo contactar direccion: " + url + ". error: " + e.Message;
				return false;
			}
		}

		private static string jsonEsc(string s) {
			if (s == null) return string.Empty;
			StringBuilder sb = new StringBuilder();
			foreach (char c in s) {
				if (c == '\\' || c == '"') sb.Append('\\').Append(c);
				else if (c < ' ') sb.Append("\\u").Append(((int)c).ToString("x4"));
				else sb.Append(c);
			}
			return sb.ToString();
		}
	}
}
