/*
 * Contract that lists projects and returns the company record linked to one project id.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using SATProcessCore.EntityObjects.Permissions;
using System.Collections.Generic;

namespace SATProcessCore.DataLayer.CustomerProjects
{
    public interface ICustomerProjects
    {
        List<Project> findProjects();
        CLS_CompaniaInfo findCustomerByProject(int projectId);

    }
}
