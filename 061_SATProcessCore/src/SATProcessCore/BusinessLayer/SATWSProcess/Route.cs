using SATProcessCore.EntityObjects.Enums;
using System;

namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// One transition: a request in CurrentStatus that gets CodeResult after Accion moves to
    /// NewStatus and records Message.
    /// </summary>
    public class Route
    {
        /// <summary>
        /// Estado actual de la solicitud.
        /// </summary>
        public SolicitudSAT.Status CurrentStatus { get; set; }
        /// <summary>
        /// Accion que se ejecutara.
        /// </summary>
        public Acciones Accion { get; set; }
        /// <summary>
        /// Codigo de la respuesta del solicitud
        /// </summary>
        public string CodeResult { get; set; }
        /// <summary>
        /// El mensaje con el que se guardara el estatus de la solicitud
        /// </summary>
        public string Message { get; set; }
        /// <summary>
        /// Estado al que llegara la solicitud
        /// </summary>
        public SolicitudSAT.Status NewStatus { get; set; }

        /// <summary>
        /// This parameterless constructor leaves both strings null and both enums at their default
        /// values.
        /// </summary>
        public Route()
        {
        }

        /// <summary>
        /// The parameter order is code, current status, action, new status, message. This differs
        /// from the property order, and the Routes table depends on it.
        /// </summary>
        public Route(string codeResult, SolicitudSAT.Status currentStatus, Acciones currentAction, SolicitudSAT.Status newStatus, String message)
        {
            this.CodeResult = codeResult;
            this.CurrentStatus = currentStatus;
            this.Accion = currentAction;
            this.Message = message;
            this.NewStatus = newStatus;
        }
    }
}
