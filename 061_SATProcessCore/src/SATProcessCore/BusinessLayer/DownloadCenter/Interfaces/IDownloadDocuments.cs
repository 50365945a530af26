/*
 * Contract for fetching documents. It covers a scheduled download for one company with its
 * template fields, plus two direct requests by RFC with an id and a timeout.
 */
using System;
using SATProcessCore.EntityObjects.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter.Interfaces
{
    public interface IDownloadDocuments
    {
     void DownloadDocuments(CLS_SchedulingDocument_Info SchedulingDocument,  CLS_SchedulingCompanies_Info Company, CLS_DownloadCenterTemplateFields_Info DownloadCenterTemplateFieldsInfo);

     /// <summary>
     /// These two operations share names with eSyncProcessType members 1 and 2.
     /// </summary>
     void ConstanciaSituacionFiscal(string RFC, Int32 Id, Int32 TimeOut);
     void OpinionCumplimiento(string RFC, Int32 Id, Int32 TimeOut);
  }
}
