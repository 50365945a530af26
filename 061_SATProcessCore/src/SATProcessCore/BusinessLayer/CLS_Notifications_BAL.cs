/*
 * Finishes a process run and mails the notifications set up for it. EndProcess stamps and saves
 * the run's result and control record, then, for a new run only, gathers the attachment files that
 * exist and calls SendNotification; any other run saves the result a second time instead.
 * SendNotification walks the notifications stored for the execution key, can test each against a
 * stored procedure, builds the receiver list, and fills the email template's [FIELD] placeholders
 * from the saved result. It can also swap a marked HTML table in the body for the run's detail
 * rows before sending by SMTP or SendGrid. SearchTableHtml finds that table, CreateDtDetails and
 * AddRowResultDetails fill a DataTable from one JSON field list, and CreateNewTableHtml turns it
 * into markup styled like the template.
 */
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Collections;
using HtmlAgilityPack;
using System.Text.RegularExpressions;
using System.IO;
using Ionic.Zip;
using Newtonsoft.Json;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.EVRERA.BusinessLayer;

namespace SATProcessCore.BusinessLayer
{
    /// <summary>
    /// Extends the base notifications class of the same name and overrides its four-argument
    /// EndProcess. It also relies on the base for m_Notifications_DAL, StartProcess and
    /// ReplaceTemplateDataConditional, whose behavior is defined there.
    /// </summary>
    public class CLS_Notifications_BAL : LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer.CLS_Notifications_BAL
    {
        #region VARIABLES
        #endregion // VARIABLES

        #region CONSTRUCTOR
        public CLS_Notifications_BAL()
        {
        }
        #endregion // CONSTRUCTOR

        #region METHODS

        /// <summary>
        /// Only the support address registered under the "Soporte Lorvavex" alias is used as a
        /// starting recipient, and only if it passes the address check. Otherwise the list stays
        /// null, and only the configured receivers get the notification mail for this run.
        /// Configured receivers are always added here.
        /// </summary>
        public void EndProcess(CLS_StartProcess_Info start_info, CLS_ResultadoProceso_Info result_info, bool SendEmailToSupport)
        {
            try
            {
                // Stays null unless the support address is found and valid. A null list passed on
                // with AddReceivers true still lets SendNotification run, starting each
                // notification from an empty list.
                List<string> lstEmails = null;
                if (SendEmailToSupport)
                {
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global.Authorization.SATProcessWSCredentials SATProcessWSCredentials = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global.Authorization.SATProcessWSCredentials();
                    Service.CLS_DefaultEmailsService service = new Service.CLS_DefaultEmailsService(SATProcessWSCredentials.Username, SATProcessWSCredentials.Password);
                    SATProcessWS.CLS_DefaultEmails_Info DefaultEmail = service.GetDefaultEmailByAlias("Soporte Lorvavex");
                    // Three checks in order: a record came back, its Email is not blank, and
                    // CLS_Email accepts its format. Failing any one leaves the list null rather
                    // than throwing.
                    if (DefaultEmail != null && !String.IsNullOrWhiteSpace(DefaultEmail.Email) && CLS_Email.IsValidEmailAddress(DefaultEmail.Email))
                    {
                        lstEmails = new List<string>() { DefaultEmail.Email };
                    }
                }
                this.EndProcess(start_info, result_info, lstEmails, true);
            }
            catch (Exception exc)
            {
                // Wraps with the method name and keeps the original exception as InnerException.
                throw new Exception("EndProcess: " + exc.Message, exc);
            }
        }

        /// <summary>
        /// Caller-supplied recipients only. AddReceivers is false, so a null list makes
        /// SendNotification return at once, yet a new run is still marked as notified afterwards.
        /// </summary>
        public void EndProcess(CLS_StartProcess_Info start_info, CLS_ResultadoProceso_Info result_info, List<string> Emails)
        {
            this.EndProcess(start_info, result_info, Emails, false);
        }

        /// <summary>
        /// Saves the run and its control record, then either notifies or saves again. The result is
        /// saved before SendNotification is called because that method does not receive
        /// result_info; it looks the result and its details up by execution key to fill the
        /// templates.
        /// </summary>
        public override void EndProcess(CLS_StartProcess_Info start_info, CLS_ResultadoProceso_Info result_info, List<string> Emails, bool AddReceivers)
        {
            try
            {
                // DateTime.MinValue marks an end date that was never set. An end date supplied by
                // the caller is kept, and the same value is later copied to the control record.
                if (result_info.EndDate == DateTime.MinValue)
                {
                    result_info.EndDate = DateTime.Now;
                }
                CLS_ControlProceso_BAL ControlProceso_BAL = new CLS_ControlProceso_BAL();
                CLS_ControlProceso_Info ControlProceso_Info = ControlProceso_BAL.GetEntityObject(start_info.ExecutionKey);
                // A null record and an Id of 0 both mean no control row exists for this key yet,
                // so StartProcess is asked to create one and the lookup is repeated.
                if (ControlProceso_Info == null || ControlProceso_Info.Id == 0)
                {
                    StartProcess(start_info.ExecutionKey, true);
                    ControlProceso_Info = ControlProceso_BAL.GetEntityObject(start_info.ExecutionKey);
                }

                CLS_ResultadoProceso_BAL ResultadoProceso_BAL = new CLS_ResultadoProceso_BAL();

                result_info.ExecutionKey = start_info.ExecutionKey;
                // ProjectId comes from configuration. If the configured code is not numeric, the
                // conversion throws before anything is saved.
                result_info.ProjectId = Convert.ToInt32(CONFIG.ProjectCode);
                if (result_info.FieldsRelations != null && result_info.FieldsRelations.Count > 0)
                {
                    // Detail rows without their own key take the run's key, so details saved with
                    // this result share its execution key. Rows that already carry a key keep it.
                    foreach (var detExp in result_info.FieldsRelations)
                    {
                        if (String.IsNullOrWhiteSpace(detExp.DetExecutionKey))
                        {
                            detExp.DetExecutionKey = result_info.ExecutionKey;
                        }
                    }
                }
                ResultadoProceso_BAL.Save(result_info);

                // Finished and the end date are saved before any mail goes out, so the control row
                // records completion even if sending fails later. The Id returned by Save replaces
                // the one in memory and is the one UpdateSend receives.
                ControlProceso_Info.EndDate = result_info.EndDate;
                ControlProceso_Info.Finished = true;
                ControlProceso_Info.Id = ControlProceso_BAL.Save(ControlProceso_Info);

                // Only a new run sends mail and is marked as notified. Any other run stores the
                // result a second time, in the Minetra database, and sends nothing.
                if (start_info.IsNew)
                {
                    // AttachedFiles is a semicolon-separated list of paths, and only paths that
                    // exist at this moment are attached. Example: "a.pdf;;b.pdf" with only a.pdf
                    // present yields one attachment, because the empty piece and the missing file
                    // both fail File.Exists.
                    List<string> AttachFileList = new List<string>();
                    if(!String.IsNullOrWhiteSpace(result_info.AttachedFiles))
                    {
                        foreach (string file in result_info.AttachedFiles.Split(';'))
                        {
                            if(File.Exists(file))
                            {
                                AttachFileList.Add(file);
                            }
                        }
                    }
                    // AddReceivers passes through unchanged, so it decides here whether configured
                    // receivers are merged into Emails.
                    SendNotification(start_info.ExecutionKey, Emails, AttachFileList, AddReceivers);
                    // Set after SendNotification returns. That includes cases where nothing was
                    // sent because of its early returns, or because a per-notification error was
                    // swallowed.
                    ControlProceso_Info.NotificationSent = true;
                    ControlProceso_BAL.UpdateSend(ControlProceso_Info.Id);
                }
                else
                {
                    // The same result object is saved again, with the destination chosen by the
                    // connection string.
                    ResultadoProceso_BAL.Save(result_info, CONFIG_CORP.DbMinetraConnectionString);
                }

            }
            catch (Exception exc)
            {
                throw new Exception("EndProcess: " + exc.Message, exc);
            }
        }

        /// <summary>
        /// Sends every notification configured for the execution key. Each notification starts from
        /// a copy of the Emails list, so receivers added for one notification are not kept for the
        /// ones after it. Errors while building or sending one mail are ignored so the next notification
        /// can still be tried.
        /// </summary>
        public void SendNotification(string ExecutionKey, List<string> Emails, List<string> AttachFileList, bool AddReceivers)
        {
            try
            {
                // A null list ends the method before anything is read, unless configured receivers
                // are to be added. An empty list continues, because configured receivers may still
                // be added to it.
                if (Emails == null && !AddReceivers)
                {
                    return;
                }

                // The DataSet is read through two tables: Notificaciones, one row per
                // notification, and Destinatarios, receivers keyed by NotificationCode.
                DataSet dsNotifications = m_Notifications_DAL.GetNotifications(ExecutionKey);

                if (dsNotifications == null)
                {
                    return;
                }

                // Holds the caller's list so each pass can start over from it, since Emails itself
                // is reassigned for every notification.
                List<string> baseEmails = Emails;
                IEnumerator Enum1 = dsNotifications.Tables["Notificaciones"].Rows.GetEnumerator();
                while (Enum1.MoveNext())
                {
                    DataRow dr1 = (DataRow)Enum1.Current;
                    // A fresh copy each pass, or null when the caller gave null. It becomes an
                    // empty list below only when receivers are to be added.
                    Emails = baseEmails == null ? null : new List<string>(baseEmails);
                    CLS_Notificacion_Info Notificacion_Info = new CLS_Notificacion_BAL().GetEntityHeader(dr1);
                    // The template is fetched by name for each notification. The placeholder
                    // substitution further down writes the filled subject and body back into this
                    // object.
                    CLS_EmailTemplateInfo EmailTemplateInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate().GetEmailTemplate(Notificacion_Info.EmailTemplateName);

                    // Sending is the default. Only a rule that runs and returns no rows turns it
                    // off.
                    bool sendToEmail = true;
                    if (!String.IsNullOrWhiteSpace(Notificacion_Info.SendingRule))
                    {
                        try
                        {
                            CLS_ProceduresDbBAL ProceduresDbBAL = new CLS_ProceduresDbBAL();
                            CLS_ProgramParametersBAL ProgramParametersBAL = new CLS_ProgramParametersBAL();
                            // A rule named R is looked up as procedure metadata "Procedure_R" and
                            // executed as the stored procedure "usp_R".
                            CLS_ProceduresDbInfo ProceduresDbInfo = ProceduresDbBAL.GetEntityObjects("Procedure_" + Notificacion_Info.SendingRule);
                            List<CLS_ProgramParametersInfo> ProgramParametersList = null;
                            if(ProceduresDbInfo != null)
                            {
                                ProgramParametersList = ProgramParametersBAL.GetEntityObjectsList(ProceduresDbInfo.Id);
                            }
                            // Without metadata, or with no parameters listed, the procedure is not
                            // run and the notification is sent.
                            if(ProgramParametersList != null && ProgramParametersList.Count > 0)
                            {
                                Hashtable list_params_values = new Hashtable();
                                foreach (var programParametersInfo in ProgramParametersList)
                                {
                                    // Every parameter gets the execution key as its value,
                                    // whatever its name. A parameter name listed twice makes
                                    // Hashtable.Add throw, and the catch below then lets the
                                    // notification be sent.
                                    list_params_values.Add(programParametersInfo.Name, ExecutionKey);
                                }

                                DataTable TestSending_dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.GetTableFromStoredProcedure("usp_" + Notificacion_Info.SendingRule, list_params_values, CONFIG.SystemConnectionString);
                                // Example: the procedure returns two rows, so the notification is
                                // sent; zero rows or a null table skips this notification only.
                                sendToEmail = (TestSending_dt != null && TestSending_dt.Rows.Count > 0);
                            }
                        }
                        catch
                        {
                            // Any failure while evaluating the rule falls back to sending, so an
                            // error in the rule does not silence the notification.
                            sendToEmail = true;
                        }
                    }

                    if (sendToEmail)
                    {
                        if (EmailTemplateInfo == null)
                        {
                            // A missing template skips only this notification; the
                            // notifications after it are still processed.
                            continue;
                        }

                        try
                        {
                            if (AddReceivers)
                            {
                                if(Emails == null)
                                {
                                    // Needed when the caller passed null, so configured receivers
                                    // have a list to join.
                                    Emails = new List<string>();
                                }
                                // Single quotes in the code are doubled, which is how a quote is
                                // escaped inside a string literal of a DataTable.Select filter. A
                                // null code becomes the filter NotificationCode = ''.
                                DataRow[] dr2 = dsNotifications.Tables["Destinatarios"].Select("NotificationCode = '" + (Notificacion_Info.NotificationCode == null ? null : Notificacion_Info.NotificationCode.Replace("'", "''")) + "'");

                                if (dr2 != null && dr2.Count() > 0)
                                {
                                    foreach (DataRow dr3 in dr2)
                                    {
                                        CLS_DestinatariosNotificacion_Info Destinatarios_Info = new CLS_DestinatariosNotificacion_BAL().GetEntityHeader(dr3);

                                        DataTable DT = null;
                                        // Receiver types other than the three handled here add
                                        // nobody.
                                        switch (Destinatarios_Info.ReceiverType)
                                        {
                                            case CLS_DestinatariosNotificacion_Info.eReceiverType.USUARIOS:
                                                #region para usuarios
                                                // A user is matched by the receiver code, and when
                                                // found its address is added without the duplicate
                                                // check the position and group branches make.
                                                LORVAVEX.EVRERA.Classes.CLS_USUARIO oUser = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByIniciales_(Destinatarios_Info.ReceiverCode);
                                                if (oUser != null)
                                                    Emails.Add(oUser.Correo);
                                                #endregion
                                                break;
                                            case CLS_DestinatariosNotificacion_Info.eReceiverType.PUESTOS:
                                                #region para puestos
                                                DT = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetAllUserByClavePuesto_(Destinatarios_Info.ReceiverCode);
                                                if (DT != null && DT.Rows.Count > 0)
                                                {
                                                    foreach (DataRow iUser in DT.Rows)
                                                    {
                                                        List<string> findMails = Emails.FindAll(x=> x.Equals(iUser["EMAIL"].ToString(), StringComparison.OrdinalIgnoreCase));
                                                        if(findMails == null || findMails.Count <= 0)
                                                        {
                                                            Emails.Add(iUser["EMAIL"].ToString());
                                                        }
                                                    }
                                                }
                                                #endregion
                                                break;
                                            case CLS_DestinatariosNotificacion_Info.eReceiverType.GRUPOS:
                                                #region para grupos
                                                // The same merge as for positions, applied to the
                                                // users of a group.
                                                DT = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetAllUserByClaveGroups_(Destinatarios_Info.ReceiverCode);
                                                if (DT != null && DT.Rows.Count > 0)
                                                {
                                                    foreach (DataRow iUser in DT.Rows)
                                                    {
                                                        List<string> findMails = Emails.FindAll(x=> x.Equals(iUser["EMAIL"].ToString(), StringComparison.OrdinalIgnoreCase));
                                                        if(findMails == null || findMails.Count <= 0)
                                                        {
                                                            Emails.Add(iUser["EMAIL"].ToString());
                                                        }
                                                    }
                                                }
                                                #endregion
                                                break;
                                        }
                                    }
                                }
                                else
                                {
                                    // When no receivers are configured for this notification, the
                                    // administrator addresses from the client configuration are
                                    // used instead.
                                    LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo info = new LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig();
                                    if(info == null || String.IsNullOrWhiteSpace(info.AdministratorEmail))
                                    {
                                        // With no configuration or no administrator address, this
                                        // notification is skipped and the loop moves on to the
                                        // next one.
                                        continue;
                                    }
                                    // AdministratorEmail is semicolon-separated. Each piece is
                                    // trimmed for the validity check, and pieces that fail it are
                                    // not added.
                                    foreach(string to in info.AdministratorEmail.Split(';'))
                                    {
                                        if (CLS_Email.IsValidEmailAddress(to.Trim()))
                                        {
                                            Emails.Add(to);
                                        }
                                    }
                                }
                            }

                            // Placeholders are filled in local copies and then written back, so
                            // the detail table below is built on a body whose field placeholders
                            // are already replaced.
                            string Body = EmailTemplateInfo.Body;
                            string Subject = EmailTemplateInfo.Subject;
                            ReplaceTemplateData(ExecutionKey, ref Subject, ref Body);
                            EmailTemplateInfo.Body = Body;
                            EmailTemplateInfo.Subject = Subject;

                            // TableFieldsdetails is a JSON list of field descriptors. It defines
                            // both the detail table's columns and the values each row takes.
                            if (!String.IsNullOrWhiteSpace(Notificacion_Info.TableFieldsdetails))
                            {
                                // Built fresh for each notification, so rows from one
                                // notification's table never carry over into the next.
                                DataTable dtDetails = CreateDtDetails(Notificacion_Info.TableFieldsdetails);
                                // Detail rows from every returned result go into one table,
                                // ordered by result and then by detail.
                                List<CLS_ResultadoProceso_Info> lstResultsDetails = new CLS_ResultadoProceso_BAL().GetProcessResultAndDetails(ExecutionKey, Notificacion_Info.NumberFieldsToDisplay);
                                if(lstResultsDetails != null && lstResultsDetails.Count > 0)
                                {
                                    foreach(CLS_ResultadoProceso_Info ResultDetails in lstResultsDetails)
                                    {
                                        if(ResultDetails.FieldsRelations != null && ResultDetails.FieldsRelations.Count > 0)
                                        {
                                            foreach (CLS_ResultadoProceso_Info.CLS_FieldRelation_Info detail in ResultDetails.FieldsRelations)
                                            {
                                                // Each row is added through the same field list, so
                                                // its values line up with the columns
                                                // CreateDtDetails created.
                                                AddRowResultDetails(Notificacion_Info.TableFieldsdetails, ref dtDetails, detail);
                                            }
                                        }
                                    }
                                    // Read again from the template because Body was already
                                    // written back. Table and count replacement run only when at
                                    // least one result came back; otherwise the markers stay in
                                    // the body. If results came back but none has details, the
                                    // table is removed and [DETAILCOUNT] becomes 0.
                                    Body = EmailTemplateInfo.Body;
                                    ReplaceTableHTML(ref Body, dtDetails, Notificacion_Info.GroupFieldDetails);
                                    // The count is the number of detail rows across all results,
                                    // not the number of results.
                                    ReplaceDetailCountHTML(ref Body, dtDetails.Rows.Count);
                                    EmailTemplateInfo.Body = Body;
                                }
                            }

                            // Any other sending method sends nothing. Emails is non-null here:
                            // without AddReceivers the early return rules out null, and with it a
                            // list was created.
                            switch (Notificacion_Info.SendingMethod)
                            {
                                case CLS_Notificacion_Info.eSendingMethod.SMTP:
                                    // SMTP settings come from the client configuration, and the
                                    // login also serves as the sender address. With no
                                    // configuration, nothing is sent for this notification.
                                    LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo info = new LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig();
                                    if(info != null)
                                    {
                                        LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(info.SmtpServer, info.SmtpPort,
                                                                                                info.SmtpLogin, info.SmtpPass,
                                                                                                info.SmtpLogin, EmailTemplateInfo.DisplayName,
                                                                                                Emails.ToArray(), EmailTemplateInfo.Subject,
                                                                                                EmailTemplateInfo.Body, false, true,
                                                                                                AttachFileList.ToArray(), info.SmtpSSL);
                                    }
                                    break;
                                // The SendGrid manager is set up with the notification's Sender.
                                case CLS_Notificacion_Info.eSendingMethod.SENDGRID:
                                    ((CLS_EmailSendGrid_BAL)new CLS_SendGridManager_BAL(Notificacion_Info.Sender))
                                        .SendMail(EmailTemplateInfo.DisplayName, Emails, EmailTemplateInfo.Subject,
                                                    EmailTemplateInfo.Body, false, true, AttachFileList);
                                    break;
                            }

                        }
                        catch (Exception)
                        {

                        }
                    }
                }
            }
            catch (Exception exc)
            {
                throw new Exception("SendNotification: " + exc.Message);
            }
        }

        /// <summary>
        /// Fills placeholders of the form [COLUMN] from the first row of the stored process result
        /// and ignores any other rows. Matching is case-sensitive on the upper-cased column name,
        /// so a template must write [ENDDATE], not [EndDate]. Boolean columns print as Si or No;
        /// other values use their ToString, so DBNull becomes an empty string.
        /// </summary>
        private void ReplaceTemplateData(string ExecutionKey, ref string Subject, ref string Body)
        {
            try
            {
                CLS_ResultadoProceso_BAL ResultadoProceso_BAL = new CLS_ResultadoProceso_BAL();

                DataTable dt = ResultadoProceso_BAL.GetProcessResult(ExecutionKey);
                // With no result row, Subject and Body stay untouched, and the conditional pass is
                // skipped as well.
                if (dt == null || dt.Rows.Count <= 0)
                {
                    return;
                }

                foreach (DataColumn column in dt.Columns)
                {
                    string dataColumn = dt.Rows[0][column.ColumnName].ToString();
                    // Example: a true SuccessExecution value turns [SUCCESSEXECUTION] into Si.
                    if (column.DataType == typeof(Boolean))
                    {
                        if (dataColumn.ToUpper().Equals("TRUE"))
                        {
                            dataColumn = "Si";
                        }
                        else if (dataColumn.ToUpper().Equals("FALSE"))
                        {
                            dataColumn = "No";
                        }
                    }
                    Body = Body.Replace("[" + column.ColumnName.ToUpper() + "]", dataColumn);
                    Subject = Subject.Replace("[" + column.ColumnName.ToUpper() + "]", dataColumn);
                }

                // Conditional replacement runs after the simple placeholders, on the same result
                // table, first for the body and then for the subject.
                base.ReplaceTemplateDataConditional(dt, ref Body);
                base.ReplaceTemplateDataConditional(dt, ref Subject);
            }
            catch (Exception ex)
            {
                throw new Exception("ReplaceTemplateData: " + ex.Message);
            }
        }

        private DataTable CreateDt(string TableFields)
        {
            try
            {
                if (!String.IsNullOrWhiteSpace(TableFields))
                {
                    List<CLS_Field_Info> Lst_Dynamic_Fields = (List<CLS_Field_Info>)CLS_Json.DeserializeObject(TableFields, typeof(List<CLS_Field_Info>));

                    DataTable dt = new DataTable();
                    dt.TableName = "Resultados";
                    //Creando Columnas
                    foreach (CLS_Field_Info _Dynamic_Fields in Lst_Dynamic_Fields)
                    {
                        switch (_Dynamic_Fields.FieldName)
                        {
                            case "ExecutionKey":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "ProcessCode":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "StartDate":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(DateTime)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "EndDate":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(DateTime)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "Description":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "SuccessExecution":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(bool)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "AttachedFiles":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "Data0":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "Data1":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "Data2":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "Data3":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "Data4":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "Data5":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "Data6":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "Data7":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "Data8":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "Data9":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "ProjectId":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(int)).Caption = _Dynamic_Fields.Description;
                                break;
                        }
                    }
                    return dt;
                }
                return null;
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("CreateDt: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Builds an empty, string-typed table whose columns follow the JSON field list in order,
        /// each captioned with the field's Description. Only DetExecutionKey and DetData0 to
        /// DetData19 are recognized, and other names are skipped. Blank input returns null. A name
        /// listed twice makes Columns.Add throw, and the error is rethrown with the method name.
        /// </summary>
        private DataTable CreateDtDetails(string TableFields)
        {
            try
            {
                if (!String.IsNullOrWhiteSpace(TableFields))
                {
                    List<CLS_Field_Info> Lst_Dynamic_Fields = (List<CLS_Field_Info>)CLS_Json.DeserializeObject(TableFields, typeof(List<CLS_Field_Info>));

                    DataTable dt = new DataTable();
                    dt.TableName = "Resultados";
                    //Creando Columnas
                    foreach (CLS_Field_Info _Dynamic_Fields in Lst_Dynamic_Fields)
                    {
                        switch (_Dynamic_Fields.FieldName)
                        {
                            case "DetExecutionKey":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData0":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData1":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData2":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData3":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData4":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData5":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData6":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData7":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData8":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData9":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData10":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData11":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData12":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData13":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData14":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData15":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData16":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData17":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData18":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                            case "DetData19":
                                dt.Columns.Add(_Dynamic_Fields.FieldName, typeof(string)).Caption = _Dynamic_Fields.Description;
                                break;
                        }
                    }
                    return dt;
                }
                return null;
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("CreateDtDetails: {0}", exc.Message));
            }
        }

        private bool AddRowResult(string TableFields, ref DataTable dt, DataRow DtRow)
        {
            try
            {
                if (!String.IsNullOrWhiteSpace(TableFields))
                {
                    List<CLS_Field_Info> Lst_Dynamic_Fields = (List<CLS_Field_Info>)CLS_Json.DeserializeObject(TableFields, typeof(List<CLS_Field_Info>));

                    DataRow _dr = dt.NewRow();
                    foreach (CLS_Field_Info _Dynamic_Fields in Lst_Dynamic_Fields)
                    {
                        switch (_Dynamic_Fields.FieldName)
                        {
                            case "ExecutionKey":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "ProcessCode":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "StartDate":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "EndDate":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "Description":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "SuccessExecution":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "AttachedFiles":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "Data0":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "Data1":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "Data2":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "Data3":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "Data4":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "Data5":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "Data6":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "Data7":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "Data8":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "Data9":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                            case "ProjectId":
                                _dr[_Dynamic_Fields.FieldName] = DtRow[_Dynamic_Fields.FieldName];
                                break;
                        }
                    }
                    dt.Rows.Add(_dr);
                }
                return true;
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("AddRowResult: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Appends one row built from a detail record, copying only the fields named in the JSON
        /// list. It must get the same list CreateDtDetails used, because each named field is
        /// written to the column of that name. Blank input adds no row and still returns true. The
        /// list is deserialized again on every call.
        /// </summary>
        private bool AddRowResultDetails(string TableFields, ref DataTable dt, CLS_ResultadoProceso_Info.CLS_FieldRelation_Info Detail)
        {
            try
            {
                if (!String.IsNullOrWhiteSpace(TableFields))
                {
                    List<CLS_Field_Info> Lst_Dynamic_Fields = (List<CLS_Field_Info>)CLS_Json.DeserializeObject(TableFields, typeof(List<CLS_Field_Info>));

                    DataRow _dr = dt.NewRow();
                    foreach (CLS_Field_Info _Dynamic_Fields in Lst_Dynamic_Fields)
                    {
                        switch (_Dynamic_Fields.FieldName)
                        {
                            case "DetExecutionKey":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetExecutionKey;
                                break;
                            case "DetData0":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData0;
                                break;
                            case "DetData1":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData1;
                                break;
                            case "DetData2":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData2;
                                break;
                            case "DetData3":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData3;
                                break;
                            case "DetData4":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData4;
                                break;
                            case "DetData5":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData5;
                                break;
                            case "DetData6":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData6;
                                break;
                            case "DetData7":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData7;
                                break;
                            case "DetData8":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData8;
                                break;
                            case "DetData9":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData9;
                                break;
                            case "DetData10":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData10;
                                break;
                            case "DetData11":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData11;
                                break;
                            case "DetData12":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData12;
                                break;
                            case "DetData13":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData13;
                                break;
                            case "DetData14":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData14;
                                break;
                            case "DetData15":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData15;
                                break;
                            case "DetData16":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData16;
                                break;
                            case "DetData17":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData17;
                                break;
                            case "DetData18":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData18;
                                break;
                            case "DetData19":
                                _dr[_Dynamic_Fields.FieldName] = Detail.DetData19;
                                break;
                        }
                    }
                    dt.Rows.Add(_dr);
                }
                return true;
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("AddRowResultDetails: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Swaps the template's detail table for one generated from dt, or removes it when dt is
        /// null or empty or the generated markup is blank. When no candidate node is found, the
        /// template string is left unchanged; otherwise it is rebuilt from the parsed document.
        /// </summary>
        private void ReplaceTableHTML(ref string plantilla_html, DataTable dt, string GroupFieldDetails)
        {
            try
            {
                HtmlDocument doc = new HtmlDocument();
                doc.OptionDefaultStreamEncoding = Encoding.UTF8;
                doc.LoadHtml(plantilla_html);
                // The node is either a matching table or, as a fallback, any element whose text
                // contains [TABLEDETAILS]. The whole node is replaced or removed either way.
                HtmlNode tblCollection = this.SearchTableHtml(doc);
                if (tblCollection != null)
                {
                    string tbl = String.Empty;
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        tbl = CreateNewTableHtml(dt, tblCollection.OuterHtml, GroupFieldDetails);
                    }

                    if (!string.IsNullOrWhiteSpace(tbl))
                    {
                        // CreateNode parses the generated markup into one node so it can take the
                        // old node's place under the same parent.
                        var nnn = HtmlNode.CreateNode(tbl);
                        tblCollection.ParentNode.ReplaceChild(nnn, tblCollection);
                        plantilla_html = doc.DocumentNode.OuterHtml;
                    }
                    else
                    {
                        // Without detail rows, the whole table, marker included, is removed from
                        // the body.
                        tblCollection.Remove();
                        plantilla_html = doc.DocumentNode.OuterHtml;
                    }
                }
            }
            catch (Exception exc)
            {
                throw new Exception("ReplaceTableHTML: " + exc.Message);
            }
        }

        /// <summary>
        /// The document is parsed only to confirm that [DETAILCOUNT] appears in text content. Once
        /// it does, every occurrence in the raw string is replaced, attributes included; a marker
        /// found only inside an attribute is left as is.
        /// </summary>
        private void ReplaceDetailCountHTML(ref string plantilla_html, int Count)
        {
            try
            {
                HtmlDocument htmlDocument = new HtmlDocument()
                {
                    OptionDefaultStreamEncoding = Encoding.UTF8
                };
                htmlDocument.LoadHtml(plantilla_html);
                var DetailCount = htmlDocument.DocumentNode.SelectNodes("//*[text()[contains(., '[DETAILCOUNT]')]]");
                if (DetailCount != null &&  DetailCount.Count > 0)
                {
                    plantilla_html = plantilla_html.Replace("[DETAILCOUNT]", Count.ToString());
                }
            }
            catch (Exception exc)
            {
                throw new Exception("ReplaceDetailCountHTML: " + exc.Message);
            }
        }

        /// <summary>
        /// Returns the first table, in document order, that holds the [TABLEDETAILS] marker in one
        /// of two shapes. If its thead has one row whose only cell is the marker, the body must
        /// have exactly one row with one cell. Otherwise the body needs exactly two rows: one whose
        /// single cell is the marker, and a second row with one cell. A thead with other than one
        /// row rules the table out. If no table fits, the first element with the marker in its own
        /// text is returned, or null.
        /// </summary>
        private HtmlNode SearchTableHtml(HtmlDocument htmlDocument)
        {
            try
            {
                HtmlNodeCollection tbls = htmlDocument.DocumentNode.SelectNodes("//table");
                if (tbls != null && tbls.Any())
                {
                    foreach (HtmlNode node in tbls)
                    {
                        // Two body rows are expected unless the thead carries the marker.
                        int rows = 2;
                        HtmlNodeCollection rowsList = null;
                        var thead = node.SelectSingleNode("thead");
                        if (thead != null)
                        {
                            rowsList = thead.SelectNodes("tr");
                            if (rowsList == null || rowsList.Count != 1)
                            {
                                continue;
                            }
                            var columns = rowsList.First().SelectNodes("th|td");
                            // InnerText must equal the marker exactly apart from case. Surrounding
                            // whitespace fails this check, leaving only the text search at the end
                            // to find it.
                            if (columns != null && columns.Count == 1 && columns.First().InnerText.Equals("[TABLEDETAILS]", StringComparison.OrdinalIgnoreCase))
                            {
                                rows = 1;
                            }
                        }
                        var tbody = node.SelectSingleNode("tbody");
                        // Rows are the table's direct tr children, unless a tbody exists, in which
                        // case only its rows count.
                        rowsList = node.SelectNodes("tr");
                        if (tbody != null)
                        {
                            rowsList = tbody.SelectNodes("tr");
                        }
                        if (rowsList != null && rowsList.Count == rows)
                        {
                            if (rows == 1)
                            {
                                // In the thead layout, the single body row must have exactly one
                                // cell; that cell later supplies the data-cell style.
                                var columns = rowsList.First().SelectNodes("th|td");
                                if (columns == null || columns.Count != 1)
                                {
                                    continue;
                                }
                                return node;
                            }
                            else
                            {
                                // The marker may be in either row, but the check that follows
                                // always reads the second row. Example: the marker in row one and
                                // a single td in row two matches.
                                foreach (HtmlNode item in rowsList)
                                {
                                    var columns = item.SelectNodes("th|td");
                                    if (columns != null && columns.Count == 1)
                                    {
                                        foreach (HtmlNode item1 in columns)
                                        {
                                            if (item1.InnerText.Equals("[TABLEDETAILS]", StringComparison.OrdinalIgnoreCase))
                                            {
                                                columns = rowsList[1].SelectNodes("th|td");
                                                if (columns != null && columns.Count == 1)
                                                {
                                                    return node;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                // XPath contains is case-sensitive here, unlike the InnerText checks above.
                var HTMLTags = htmlDocument.DocumentNode.SelectNodes("//*[text()[contains(., '[TABLEDETAILS]')]]");
                if (HTMLTags != null && HTMLTags.Count > 0)
                {
                    return HTMLTags.First();
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("SearchTableHtml: " + ex.Message);
            }
        }

        /// <summary>
        /// Generates the replacement table, copying styles from the template: the table's
        /// attributes, the single cell of the first row for header cells, and the single cell of
        /// the second row for data cells, with width dropped from cells. If TableHtml holds no
        /// table element, a fixed default table tag is used. The header shows each column's
        /// Caption, and the data cells show column values through ToString.
        /// </summary>
        private string CreateNewTableHtml(DataTable dt, string TableHtml, string GroupFieldDetails)
        {
            StringBuilder style_table = new StringBuilder();
            StringBuilder style_tr = new StringBuilder();
            StringBuilder style_td_col = new StringBuilder();
            StringBuilder style_td = new StringBuilder();
            StringBuilder tbl = new StringBuilder();
            try
            {
                HtmlDocument doc = new HtmlDocument();
                doc.LoadHtml(TableHtml);
                var node = doc.DocumentNode.SelectSingleNode("//table");
                if (node != null)
                {
                    // //tr counts rows in thead and tbody together, so the thead-marker layout
                    // also yields two rows: the marker row first and the data row second.
                    var rows = doc.DocumentNode.SelectNodes("//tr");
                    if (rows != null && rows.Count == 2)
                    {
                        var columns = rows[0].SelectNodes("th|td");
                        if (columns != null && columns.Count == 1)
                        {
                            #region Attrs
                            if (node.Attributes.Count > 0)
                            {
                                node.Attributes.ToList().ForEach(n =>
                                {
                                    style_table.AppendFormat("{0}=\"{1}\" ", n.Name, n.Value);
                                });
                            }
                            if (rows[0].Attributes.Count > 0)
                            {
                                rows[0].Attributes.ToList().ForEach(n =>
                                {
                                    style_tr.AppendFormat("{0}=\"{1}\" ", n.Name, n.Value);
                                });
                            }
                            if (columns[0].Attributes.Count > 0)
                            {
                                columns[0].Attributes.ToList().ForEach(n =>
                                {
                                    // Width is not copied to header cells; every other attribute
                                    // is copied as name="value".
                                    if (!n.Name.Equals("width", StringComparison.OrdinalIgnoreCase))
                                    {
                                        style_td_col.AppendFormat("{0}=\"{1}\" ", n.Name, n.Value);
                                    }
                                });
                            }
                        }
                        // Data-cell attributes are read even when the first row did not have
                        // exactly one cell.
                        columns = rows[1].SelectNodes("th|td");
                        if (columns != null && columns.Count == 1 && columns[0].Attributes.Count > 0)
                        {
                            columns[0].Attributes.ToList().ForEach(n =>
                            {
                                if (!n.Name.Equals("width", StringComparison.OrdinalIgnoreCase))
                                {
                                    style_td.AppendFormat("{0}=\"{1}\" ", n.Name, n.Value);
                                }
                            });
                        }
                    }
                    #endregion
                }
                else
                {
                    // Reached when the located node is not a table, for example a paragraph that
                    // holds [TABLEDETAILS].
                    style_table.Append("id=\"customers\" cellspacing=\"0\" width=\"100%\"");
                }

                // NINGUNO or a blank value turns grouping off. Any other value must name a column
                // of dt, or the grouping below throws.
                bool GroupBy = !string.IsNullOrWhiteSpace(GroupFieldDetails) && !GroupFieldDetails.Equals("NINGUNO", StringComparison.OrdinalIgnoreCase);
                bool addStyleFirstColumn = false;
                tbl.AppendFormat("<table {0}> <thead> <tr>", style_table.ToString());
                foreach (DataColumn dtcol in dt.Columns)
                {
                    if (GroupBy)
                    {
                        if (dtcol.ColumnName.Equals(GroupFieldDetails, StringComparison.OrdinalIgnoreCase))
                        {
                            // The group column keeps an empty header cell so the header stays
                            // aligned with the data rows.
                            tbl.Append("<th style=\"border-right:none;\"></th>");
                            continue;
                        }
                        else
                        {
                            // The first non-group header makes sure border-left:none is present:
                            // it is added as a new style attribute when no header style was
                            // copied, otherwise merged once through AddBorderLeftNone. The builder
                            // keeps the change, so later header cells carry it too.
                            if (style_td_col.Length <= 0)
                            {
                                addStyleFirstColumn = true;
                                style_td_col.Append("style=\"border-left:none;\"");
                            }
                            if (!addStyleFirstColumn)
                            {
                                AddBorderLeftNone(style_td_col);
                                addStyleFirstColumn = true;
                            }
                        }
                    }
                    tbl.AppendFormat("<th {0}>{1}</th>", style_td_col.ToString(), dtcol.Caption);
                }
                tbl.Append("</tr> </thead> <tbody>");
                if (GroupBy)
                {
                    // Enumerable.GroupBy keeps groups in the order each key first appears, and
                    // rows keep their original order within a group.
                    var GroupsRows = dt.Rows.OfType<DataRow>().GroupBy(Grupo => Grupo[GroupFieldDetails]);
                    if (GroupsRows != null)
                    {
                        bool addStyleFirstColumn2 = false;
                        foreach (var Group in GroupsRows)
                        {
                            // The group label row spans all columns, the group column included.
                            tbl.AppendFormat("<tr style=\"background-color: #f2f2f2;text-align:left;font-weight:bold;\"><td colspan=\"{0}\">{1}</td></tr>", dt.Columns.Count, Group.Key.ToString());
                            foreach (DataRow dr in Group)
                            {
                                tbl.Append("<tr>");
                                foreach (DataColumn dtcol in dt.Columns)
                                {
                                    if (dtcol.ColumnName.Equals(GroupFieldDetails, StringComparison.OrdinalIgnoreCase))
                                    {
                                        tbl.Append("<td style=\"border-right:none;\"></td>");
                                    }
                                    else
                                    {
                                        // The same first-cell adjustment as for headers, applied
                                        // to the data style with its own flag, so header and data
                                        // styles are adjusted independently.
                                        if (style_td.Length <= 0)
                                        {
                                            addStyleFirstColumn2 = true;
                                            style_td.Append("style=\"border-left:none;\"");
                                        }
                                        if (!addStyleFirstColumn2)
                                        {
                                            AddBorderLeftNone(style_td);
                                            addStyleFirstColumn2 = true;
                                        }
                                        tbl.AppendFormat("<td {0}>{1}</td>", style_td.ToString(), dr[dtcol.ColumnName].ToString());
                                    }
                                }
                                tbl.Append("</tr>");
                            }
                        }
                    }
                }
                else
                {
                    // Without grouping, data cells use the copied data style unchanged, and
                    // headers use the copied header style.
                    foreach (DataRow dr in dt.Rows)
                    {
                        tbl.Append("<tr>");
                        foreach (DataColumn dtcol in dt.Columns)
                        {
                            tbl.AppendFormat("<td {0}>{1}</td>", style_td.ToString(), dr[dtcol.ColumnName].ToString());
                        }
                        tbl.Append("</tr>");
                    }
                }
                tbl.Append("</tbody> </table>");
            }
            catch (Exception ex)
            {
                throw new Exception("CreateNewTableHtml: " + ex.Message);
            }
            // Reached only after the closing tags are appended. An exception is rethrown instead,
            // so a partial table is never returned.
            return tbl.ToString();
        }

        /// <summary>
        /// Adds border-left:none; inside an existing style attribute, or appends a new one. The
        /// leading space lets an attribute at position 0 match while skipping names such as
        /// data-style. The index found in the padded string is where the s of style sits in the
        /// original, so pos + 7 lands just after style=". Example: style="color:red;" becomes
        /// style="border-left:none;color:red;".
        /// </summary>
        private static void AddBorderLeftNone(StringBuilder style)
        {
            int pos = (" " + style.ToString()).IndexOf(" style=\"", StringComparison.OrdinalIgnoreCase);
            if (pos >= 0)
            {
                style.Insert(pos + 7, "border-left:none;");
            }
            else
            {
                style.Append("style=\"border-left:none;\" ");
            }
        }
        #endregion // METHODS
    }
}
