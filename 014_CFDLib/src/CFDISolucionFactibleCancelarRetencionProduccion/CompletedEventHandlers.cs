using System;
using System.ComponentModel;
using CFDLib.CFDISolucionFactibleCancelarRetencionTest;

namespace CFDLib.CFDISolucionFactibleCancelarRetencionProduccion
{
    public delegate void getStatusCancelacionAsincronaCompletedEventHandler(object sender, getStatusCancelacionAsincronaCompletedEventArgs e);

    public delegate void cancelarSectorPrimarioCompletedEventHandler(object sender, cancelarSectorPrimarioCompletedEventArgs e);

    public delegate void enviarSolicitudCancelacionAsincronoCompletedEventHandler(object sender, enviarSolicitudCancelacionAsincronoCompletedEventArgs e);

    public delegate void cancelarCompletedEventHandler(object sender, cancelarCompletedEventArgs e);

    public delegate void enviarSolicitudCancelacionCompletedEventHandler(object sender, enviarSolicitudCancelacionCompletedEventArgs e);

    public delegate void cancelarAsincronoCompletedEventHandler(object sender, cancelarAsincronoCompletedEventArgs e);
}
