using System;
using System.ComponentModel;

namespace CFDLib.CFDISolucionFactibleTest
{
    public delegate void cancelarCompletedEventHandler(object sender, cancelarCompletedEventArgs e);

    public delegate void enviarSolicitudCancelacionCompletedEventHandler(object sender, enviarSolicitudCancelacionCompletedEventArgs e);

    public delegate void timbrarBase64CompletedEventHandler(object sender, timbrarBase64CompletedEventArgs e);

    public delegate void timbrarCompletedEventHandler(object sender, timbrarCompletedEventArgs e);

    public delegate void cancelarBase64CompletedEventHandler(object sender, cancelarBase64CompletedEventArgs e);
}
