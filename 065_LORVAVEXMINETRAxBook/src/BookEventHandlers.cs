/*
 * Splits a participant's names string into marked surnames, brace-wrapped details and plain words,
 * and returns them in a Hashtable. Three passes run in order over one shrinking copy of the input.
 * Surnames written as "*text{" are collected and cut out first. Then "{text}" details are found in
 * what remains and cut out. Finally the remaining space-separated words become references, and any
 * text that survives all three removals is stored under "m_strNamesString".
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using Microsoft.VisualBasic.CompilerServices;


namespace LORVAVEX.MINETRA.xBook
{
    public partial class BookEventHandlers
    {
        /// <summary>
        /// Returns null for null or blank input. Otherwise it returns a Hashtable whose three list
        /// entries are always present and whose "m_strNamesString" entry appears only when leftover
        /// text remains. For example, "*Perez{ {Juan} Ana" gives surname "Perez", detail "{Juan"
        /// and reference "Ana", with nothing left over.
        /// </summary>
        private static Hashtable ParsearNombresParticipante(string nombres)
        {
            checked
            {
                Hashtable result;
                try
                {
                    if(nombres == null || string.IsNullOrEmpty(nombres.Trim()))
                    {
                        result = null;
                    }
                    else
                    {
                        List<string> apellidos = new List<string>();
                        List<string> detalles = new List<string>();
                        List<string> referencias = new List<string>();
                        string token = string.Empty;
                        bool capturando = false;
                        Hashtable hashtable = new Hashtable();
                        // The lists are stored before they are filled; later Add calls still show
                        // through the table because it holds these same list objects.
                        hashtable.Add("m_arrDetails", detalles);
                        hashtable.Add("m_arrApellidos", apellidos);
                        hashtable.Add("m_arrReferencias", referencias);
                        string texto = nombres;
                        for (int indice = 0; indice < texto.Length; indice++)
                        {
                            string caracter = Conversions.ToString(texto[indice]);
                            // A "*" opens a surname capture. The opening "*" does not close it,
                            // because the close test below needs the token to hold more than that
                            // one character.
                            if(Operators.CompareString(caracter, "*", false) == 0)
                            {
                                capturando = true;
                            }
                            if(capturando)
                            {
                                token += caracter;
                                // A second "*", or a "}" before any "{", abandons the capture, so
                                // "*abc*" and "*abc}" are dropped.
                                if((Operators.CompareString(caracter, "*", false) == 0 && Operators.CompareString(token, "*", false)
                                    != 0) || Operators.CompareString(caracter, "}", false) == 0)
                                {
                                    capturando = false;
                                    token = string.Empty;
                                }
                                // A "{" ends the surname token with its markers included, e.g.
                                // "*Perez{". A bare "*{" is skipped.
                                if(Operators.CompareString(caracter, "{", false) == 0)
                                {
                                    capturando = false;
                                    if(Operators.CompareString(token.Trim(), "*", false) != 0)
                                    {
                                        apellidos.Add(token);
                                    }
                                    token = string.Empty;
                                }
                            }
                        }
                        // An unfinished surname at the end of the string is dropped.
                        if(capturando)
                        {
                            capturando = false;
                            token = string.Empty;
                        }
                        int ultimoApellido = apellidos.Count - 1;
                        for (int i = 0; i <= ultimoApellido; i++)
                        {
                            // The raw token, markers included, must be cut from the string before
                            // the markers are stripped, or Replace would not match it. Replace
                            // also removes every repeat of that token.
                            nombres = nombres.Replace(apellidos[i], string.Empty);
                            apellidos[i] = apellidos[i].Replace("*", string.Empty).Replace("{", string.Empty);
                        }
                        foreach (char letra in nombres)
                        {
                            string caracter = Conversions.ToString(letra);
                            if(Operators.CompareString(caracter, "{", false) == 0)
                            {
                                // This pass reads the string after surname removal, so a "{"
                                // already used as a surname's closing marker never opens a detail.
                                capturando = true;
                            }
                            if(capturando)
                            {
                                token += caracter;
                                // A "*" or a second "{" inside a detail discards it, so only "{text}"
                                // with no inner marker survives.
                                if(Operators.CompareString(caracter, "*", false) == 0 || (Operators.CompareString(caracter, "{", false) == 0 && Operators.CompareString(token,
                                    "{", false) != 0))
                                {
                                    capturando = false;
                                    token = string.Empty;
                                }
                                if(Operators.CompareString(caracter, "}", false) == 0)
                                {
                                    capturando = false;
                                    if(Operators.CompareString(token.Trim(), "}", false) != 0)
                                    {
                                        detalles.Add(token);
                                    }
                                    token = string.Empty;
                                }
                            }
                        }
                        // Unlike surnames, an unterminated trailing detail is kept after trimming,
                        // e.g. "{abc".
                        if(capturando)
                        {
                            capturando = false;
                            detalles.Add(token.Trim());
                            token = string.Empty;
                        }
                        int ultimoDetalle = detalles.Count - 1;
                        for (int j = 0; j <= ultimoDetalle; j++)
                        {
                            nombres = nombres.Replace(detalles[j], string.Empty);
                            // Only "}" is stripped, so a stored detail keeps its leading brace:
                            // "{Juan}" becomes "{Juan".
                            detalles[j] = detalles[j].Replace("}", string.Empty);
                        }
                        nombres = nombres.Trim();
                        // Consecutive spaces yield empty words, which are skipped and not added to
                        // the references.
                        string[] palabras = nombres.Split(new char[]
                        {
                    ' '
                        });
                        foreach (string palabra in palabras)
                        {
                            // Words that still hold a marker character stay in the string and end
                            // up in the leftover entry.
                            if(palabra.Trim().Length > 0 && !palabra.Contains("*") && !palabra.Contains("{") && !palabra.Contains("}"))
                            {
                                referencias.Add(palabra.Trim());
                            }
                        }
                        int ultimaReferencia = referencias.Count - 1;
                        for (int k = 0; k <= ultimaReferencia; k++)
                        {
                            // Each plain word is removed from the string only where it stands as a
                            // whole word. Whatever remains, such as stray
                            // marker fragments, becomes the leftover names entry.
                            nombres = Regex.Replace(nombres, @"(?<!\S)" + Regex.Escape(referencias[k]) + @"(?!\S)", string.Empty);
                            referencias[k] = referencias[k];
                        }
                        // The key is added only when text remains, so code reading the table
                        // cannot assume it exists.
                        if(!string.IsNullOrEmpty(nombres.Trim()))
                        {
                            hashtable.Add("m_strNamesString", nombres.Trim());
                        }
                        result = hashtable;
                        return result;
                    }
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    // Any failure is rethrown as a new Exception that carries only the inner
                    // exception's message text.
                    throw new Exception(string.Format("Error al parsear los nombres del Particpante {0}", ex.Message));
                }
                // Reached only through the null or blank branch, which leaves result null.
                return result;
            }
        }
    }
}
