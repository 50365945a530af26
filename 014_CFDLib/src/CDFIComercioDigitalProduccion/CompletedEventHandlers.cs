using System;
using System.ComponentModel;

namespace CFDLib.CDFIComercioDigitalProduccion
{
    public delegate void RetencionTimbreCompletedEventHandler(object sender, RetencionTimbreCompletedEventArgs e);

    public delegate void RetencionXmlCompletedEventHandler(object sender, RetencionXmlCompletedEventArgs e);

    public delegate void RetencionZIPCompletedEventHandler(object sender, RetencionZIPCompletedEventArgs e);
}
