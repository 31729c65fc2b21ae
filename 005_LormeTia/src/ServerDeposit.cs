using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    [Table("ServerDeposits")]
    public class ServerDeposit : INotifyPropertyChanged
    {
        [Key]
        public int ServerDepositId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
