/*
 * Holds a certificate file's name, folder and password; FullName joins folder and name back into
 * one path, so the full-path constructor round-trips the path it was given.
 */
using ConnectorSATCore.EntityObjects.Interfaces;
using System;

namespace SATProcessCore.EntityObjects.ConnectorSAT
{
	public class CLS_Certificate : ICertificate
	{
		public CLS_Certificate() { }

		public CLS_Certificate(ICertificate certificate)
		{
			Name = certificate.Name;
			PathFile = certificate.PathFile;
			Password = certificate.Password;
		}

		/// <summary>
		/// Splits a full path: a file named cert inside folder dir gives Name cert and PathFile
		/// dir, which FullName joins back.
		/// </summary>
		public CLS_Certificate(String fullName, String password)
		{
			Name = System.IO.Path.GetFileName(fullName);
			PathFile = System.IO.Path.GetDirectoryName(fullName);
			Password = password;
		}

		public CLS_Certificate(String name, String path, String password)
		{
			Name = name;
			PathFile = path;
			Password = password;
		}

		public String PathFile { get; set; }

		public String Name { get; set; }

		public String FullName => System.IO.Path.Combine(PathFile, Name);

		public String Password { get; set; }
	}
}
