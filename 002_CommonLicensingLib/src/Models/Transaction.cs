/*
 * Payment transaction from the transaction API, with payer email, date, invoice number, invoice
 * bytes and version.
 */
using System;

namespace CommonLicensing.Lib.Models
{
    public class Transaction
    {
        public string TransactionId { get; set; }

        public string PayerEmail { get; set; }

        public DateTime? TransactionDate { get; set; }

        public string InvoiceNumber { get; set; }

        public byte[] InvoiceData { get; set; }

        public string Version { get; set; }
    }
}
