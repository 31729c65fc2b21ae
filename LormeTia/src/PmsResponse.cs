/*
 * Result of a PMS request: the action, any folios returned, socket and general error flags, and an
 * error description.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace LormeTia
{
    public class PmsResponse : INotifyPropertyChanged
    {
        public LormeTia.Enums.PmsAction Action { get; set; }
        public ObservableCollection<PmsFolio> Folios { get; set; }
        public bool IsSocketError { get; set; }
        public bool IsError { get; set; }
        public string ErrorDescription { get; set; }
        public event PropertyChangedEventHandler PropertyChanged;
        public PmsResponse()
        {
            // Folios starts as an empty collection, so readers can enumerate it without checking
            // for null.
            Folios = new ObservableCollection<PmsFolio>();
        }
    }
}
