using ValbeTra.Models.Attributes;
using MelroroLibrary.Enums;
using System;

namespace ValbeTra.Models.v1.Workorder
{
    /// <summary>
    /// Work order fields shared by the request graph and by time reports that embed a work order.
    /// </summary>
    public class WorkorderBase
    {
        /// <summary>
        /// PK
        /// </summary>
        [OrderBy(true)]
        public int Id { get; set; }

        /// <summary>
        /// FK
        /// </summary>
        public int? Project0 { get; set; }

        /// <summary>
        /// FK
        /// </summary>
        public int? Project1 { get; set; }

        /// <summary>
        /// FK
        /// </summary>
        public int? Project2 { get; set; }

        /// <summary>
        /// FK
        /// </summary>
        public int? CompanyId { get; set; }



        /// <summary>
        /// Identificativo dell'attività svolta, arbitrario (simile a QUICK CATEGORY).
        /// Per esempio se il work order è installazione di una telecamera CCTV, is type scriveremo
        /// 'TELECAMERE CCTV'
        /// </summary>
        [Default]
        public string Workingsite { get; set; }

        public string Comment { get; set; }

        /// <summary>
        /// 
        /// Valori da inserire:
        /// 0	NEW
        /// 1	ONGOING
        /// 2	ON-HOLD
        /// 3	COMPLETED
        /// 4	BILLING
        /// 5	INVOICED
        /// -1	CANCELED
        /// 
        /// Default 0
        /// </summary>
        public WorkorderStatus? Status { get; set; }

        /// <summary>
        /// La data in cui si prevede che i lavori iniziano
        /// </summary>
        public DateTime? StartDate { get; set; }

        /// <summary>
        /// 
        /// La data in cui si prevede che i lavori finiscono
        /// </summary>
        public string EndDate { get; set; }

        /// <summary>
        /// 
        /// Data di creazione
        /// </summary>
        public DateTime? Created { get; set; }

        /// <summary>
        /// Data dell'ultimo aggiornamento
        /// </summary>
        public DateTime? Modified { get; set; }

        /// <summary>
        /// 
        /// Il numero di ordine a soggetto (detto anche committente, per ogni intervento che
        /// svolgiamo troviamo sempre sul documento che ci accompagna un numero di ordine che è
        /// variabile da intervento a intervento a seconda dell'impresa presso cui noi lavori / s
        /// volgiamo l'intervento)
        /// </summary>
        public string Corporateno { get; set; }

        /// <summary>
        /// 
        /// Acquirente
        /// </summary>
        public string Assigner { get; set; }

        /// <summary>
        /// 
        /// Marcatura fatturazione (quando un committente ci chiede che su ogni file da inviarci come fattura venga equivale)
        /// </summary>
        public string Invoicemarking { get; set; }

        public string InvoiceName { get; set; }

        /// <summary>
        /// 
        /// Indirizzo
        /// </summary>
        public string InvoiceAddress1 { get; set; }

        /// <summary>
        /// 
        /// Indirizzo 2
        /// </summary>
        public string InvoiceAddress2 { get; set; }

        /// <summary>
        /// 
        /// CAP
        /// </summary>
        public string InvoicePostcode { get; set; }

        /// <summary>
        /// 
        /// Città
        /// </summary>
        public string InvoiceCity { get; set; }

        /// <summary>
        /// 
        /// Telefono
        /// </summary>
        public string InvoicePhone { get; set; }

        /// <summary>
        /// Telefono/cellulare
        /// </summary>
        public string InvoiceMobile { get; set; }

        /// <summary>
        /// 
        /// Fax
        /// </summary>
        public string InvoiceFax { get; set; }

        /// <summary>
        /// 
        /// Indirizzo internet
        /// </summary>
        public string InvoiceEmail { get; set; }

        /// <summary>
        /// 
        /// Numero cliente
        /// </summary>
        public string CustomerNo { get; set; }

        /// <summary>
        /// 
        /// Descrizione
        /// </summary>
        public string Description { get; set; }

        /// <summary>
        /// 
        /// Nome del referente di richiesta presso il committente, per informazioni
        /// </summary>
        public string Contactperson { get; set; }

        /// <summary>
        /// 
        /// Telefono del referente di richiesta
        /// </summary>
        public string Contactphone { get; set; }

        /// <summary>
        /// 
        /// Alternativa a PriceList
        /// Valori da inserire:
        /// 0 NO
        /// 1 METRE
        /// 2 HOURLY-PRICE
        /// 3 ALL-INCLUSIVE
        /// 4 KM
        /// 5 ROLLOUT-METRE
        /// 6 BFTU-METRE
        /// 7 SERVICETECH-HRS
        /// 8 COMMISSIONING-HRS
        /// 9 MISC-HOURLY
        /// 10 MISC-METRE
        /// 11 MISC-ALLINCLUSIVE
        /// 12 COMMERCIAL-01
        /// 13 COMMERCIAL-02
        /// 14 COMMERCIAL-03
        /// 15 COMMERCIAL-04
        /// 16 COMMERCIAL-05
        /// 17 COMMERCIAL-06
        /// 18 COMMERCIAL-07
        /// 19 COMMERCIAL-08
        /// 20 COMMERCIAL-09
        /// 
        /// </summary>
        public int? Debitmethod { get; set; }

        /// <summary>
        /// Alternativa a Debitmethod
        /// Valori da inserire
        /// 0 - NO PRICELIST
        /// 1 - CABLE
        /// 2 - MATERIAL-HOURLY
        /// 3 - CABLE-HOURLY
        /// 4 - CABLE LAYING R.B.
        /// 5 - CABLING HOURLY R.B.
        /// 6 - CABLING HOURLY R.B. M
        /// 7 - CABLING R.B. METER
        /// 8 - CABLING R.B. T&M
        /// 9 - CABLING HOURLY
        /// 10 - STORIES
        /// 11 - MORE THAN 10 YEARS
        /// 12 - SERVICE AREA
        /// 13 - TEST PERIOD
        /// 14 - PER ABSENCE DAYS
        /// 15 - TEST WAREHOUSE
        /// 16 - NOT INVOICED
        /// 17 - NEVER TARGET
        /// 18 - 
        /// 19 - INSTALLATION COST
        /// 20 - UNIT HOUR
        /// 21 - CABLE WORK
        /// 22 - BUILDING
        /// 23 - BUILDING 20%
        /// 24 - BUILDING 30%
        /// 25 - BUILDING 40%
        /// 26 - MATERIAL
        /// 27 - THRESHOLD
        /// 28 - TRAVEL COST BILLING
        /// 29 - TEST PART
        /// 30 - PROVINCE
        /// 31 - DIARIO 300,00 EURO
        /// 32 - TRAGITTO 0,33/0,45 CENTESIMI
        /// 33 - METRI
        /// 34 - TELEFONIA
        /// 35 - IMPIANTO ALLARME
        /// 36 - BUILDING BASE METER
        /// 37 - FIBER CABLE
        /// 38 - TRAVEL COST 2012 (1,10)
        /// 39 - WAITING COST PERIODTIME ONE DAY
        /// 40 - TRAVEL COST 2013 (1,32)
        /// 41 - CONTROL
        /// 42 - WORK ONE DAY
        /// 43 - TRAVEL COST BILLING 2014
        /// 44 - TRAVEL COST 2014 (1,47)
        /// 45 - WATING COST PERIODTIME TWO DAYS
        /// 46 - WAITING COST PERIODTIME MORE DAYS
        /// 47 - WAITING COST PERIODTIME ONE DAY 2014
        /// 48 - TRAVEL COST 2015
        /// 49 - TRAVEL COST BILLING 2015
        /// 50 - WAITING COST PERIODTIME ONE KM 2015
        /// 51 - MATERIALE GP
        /// 52 - TRAVEL COST BILLING FLAT RATE PER TRIP 0-20 KM
        /// 53 - TRAVEL COST BILLING FLAT RATE PER TRIP 21-50 KM
        /// 54 - TRAVEL COST BILLING FLAT RATE PER TRIP 51-100 KM
        /// 55 - TRAVEL COST BILLING FLAT RATE PER TRIP OVER 101 KM
        /// 56 - WAITING COST PERIODTIME TWO DAYS 2016
        /// 57 - WAITING COST 2016 WORK ONE DAY
        /// 58 - WAITING COST APPOINTMENT ONE DAY
        /// 59 - WAITING COST APPOINTMENT TWO DAYS
        /// 60 - WAITING COST APPOINTMENT MORE DAYS
        /// 61 - WAITING COST 2016 FLAT RATE PER CALENDAR DAY
        /// 62 - AUTORIZATION ROAD WORK - MONTH
        /// 63 - NIGHT WORK
        /// 64 - WORK ON SITE
        /// 65 - SITE VISIT
        /// 66 - ROAD CLEARING
        /// 67 - LANGUAGE SKILLS
        /// 68 - TRAVEL COST GENOA
        /// 69 - TRAVEL COST SPEZIA
        /// 70 - TRAVEL COST AULLA
        ///
        /// </summary>
        public int? Price { get; set; }
        /// <summary>
        /// Redundant field.Not used.
        /// </summary>
        public int? Subcontent { get; set; }

        /// <summary>
        /// 
        /// Tipo di ordine : 0 subordine
        /// </summary>
        public WorkorderType? Ordertype { get; set; }

        /// <summary>
        /// 
        /// Puntamento ad una tabella di dati anagrafici
        /// </summary>
        public int? OfficeId { get; set; }

        /// <summary>
        /// 
        /// Venditore del workorder
        /// </summary>
        public int? SalesmanId { get; set; }

        /// <summary>
        /// 
        /// Alternativa a debitmethod
        /// </summary>
        public string Pricelist { get; set; }

        /// <summary>
        /// 
        /// Ora in cui si prevede che i lavori iniziano
        /// </summary>
        public string StartTime { get; set; }

        /// <summary>
        /// 
        /// Nome del tecnico a cui assegnare il work oder, con cui ci siamo accordati per il servizio, diffrente da Contact
        /// </summary>
        public string BuyerName { get; set; }

        /// <summary>
        /// 
        /// Numero cellulare del tecnico
        /// </summary>
        public string BuyerPhone { get; set; }

        /// <summary>
        /// 
        /// Citta dove forniamo il servizio
        /// </summary>
        public string City { get; set; }

        /// <summary>
        /// 
        /// Il numero codificato al fine di evidenziare aspetti particolari del work order
        /// </summary>
        public int? Flags { get; set; }

        /// <summary>
        /// 
        /// Marcatura separata dell'ordine, usata solo quando c'è un ordine separato ( eg. Bonifica).
        /// </summary>
        public string Ordermarking { get; set; }

        /// <summary>
        /// 
        /// Puntamento alla pre-fatura (iterazioni del conteggio economico del work order)
        /// </summary>
        public int? PreinvoiceId { get; set; }

        /// <summary>
        /// 
        /// Responsabile del work order, spesso coincide con l'account
        /// </summary>
        public int? ManagerId { get; set; }

        /// <summary>
        /// 
        /// Mail di contatto desunta dall'anagrafica Officecontact ed utilizzata per comunicazioni
        /// relative ad un particolare Workorder. Da non confondere con eventuali mail dell'impianto.
        /// </summary>
        public string ContactEmail { get; set; }

        /// <summary>
        /// 
        /// Mail commerciale per comunicazioni commercial relative ad un particolare Workorder
        /// </summary>
        public string BuyerEmail { get; set; }

        /// <summary>
        /// 
        /// Registra la posizione GPS al momento della creazione di un work order
        /// </summary>
        public decimal? Latitude { get; set; }

        /// <summary>
        /// 
        /// Registra la posizione GPS al momento della creazione di un work order
        /// </summary>
        public decimal? Longitude { get; set; }

        /// <summary>
        /// 
        /// Momento dell'ultimo telegramma radio
        /// </summary>
        public DateTime? Timestamp { get; set; }

        /// <summary>
        /// 
        /// Direzione dell'ultimo telegramma radio
        /// </summary>
        public decimal? Heading { get; set; }

        /// <summary>
        /// 
        /// Velocità dell'ultimo telegramma radio
        /// </summary>
        public decimal? Speed { get; set; }

        /// <summary>
        /// 
        /// Momento di ricezione dell'ultimo telegramma radio
        /// </summary>
        public DateTime? Received { get; set; }

        /// <summary>
        /// 
        /// Accuratezza della posizione calcolata
        /// </summary>
        public int? Accuracy { get; set; }

        /// <summary>
        /// 
        /// Indica se il work order è un duplicato (e riporta l'id del work order originale).
        /// </summary>
        public int? Splitreference { get; set; }

        /// <summary>
        /// 
        /// Indica la temperatura dell'unità
        /// </summary>
        public decimal? Temperature { get; set; }

        /// <summary>
        /// 
        /// Indica se esiste uno scheme (informazione utilizzata dalla app mobile)
        /// </summary>
        public int? SchemeExists { get; set; }

        /// <summary>
        /// 
        /// XML generic single field value
        /// </summary>
        [InternalOnly]
        public string Xmlcode { get; set; }

        /// <summary>
        /// 
        /// La stessa corporateno ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string CorporatenoSeparate { get; set; }

        /// <summary>
        /// 
        /// La stessa Assigner ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string AssignerSeparate { get; set; }

        /// <summary>
        /// 
        /// La stessa Invoice marking ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string InvoicemarkingSeparate { get; set; }

        /// <summary>
        /// 
        /// La stessa Invoice name ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string InvoiceNameSeparate { get; set; }

        /// <summary>
        /// 
        /// La stessa Invoice Address1 ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string InvoiceAddress1Separate { get; set; }

        /// <summary>
        /// 
        /// La stessa Invoice Address2 ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string InvoiceAddress2Separate { get; set; }

        /// <summary>
        /// 
        /// La stessa Invoice postcode ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string InvoicePostcodeSeparate { get; set; }

        /// <summary>
        /// 
        /// La stessa Invoice City ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string InvoiceCitySeparate { get; set; }

        /// <summary>
        /// 
        /// La stessa Invoicephone ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string InvoicePhoneSeparate { get; set; }

        /// <summary>
        /// 
        /// La stessa InvoiceMobile ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string InvoiceMobileSeparate { get; set; }

        /// <summary>
        /// 
        /// La stessa InvoiceFax ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string InvoiceFaxSeparate { get; set; }

        /// <summary>
        /// 
        /// La stessa InvoiceEmail ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string InvoiceEmailSeparate { get; set; }

        /// <summary>
        /// 
        /// La stessa CustomerNo ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string CustomerNoSeparate { get; set; }

        /// <summary>
        /// 
        /// La stessa pricelist ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string PricelistSeparate { get; set; }
        /// <summary>
        /// 
        /// La stessa Buyername ma evidenziato il fatto che c'era un doppio ordine del committente
        /// (es: Bonifica)
        /// </summary>
        public string BuyerNameSeparate { get; set; }

        /// <summary>
        /// 
        /// Contatto di conferma per la marcatura separata
        /// </summary>
        public string BuyerPhoneSeparate { get; set; }

        /// <summary>
        /// 
        /// E-Mail di contatto di conferma per la marcatura separata
        /// </summary>
        public string BuyerEmailSeparate { get; set; }

        /// <summary>
        /// 
        /// Data contenente QUANDO il work oder ha avuto in stato di messo in OPEN
        /// </summary>
        public DateTime? StatusOngoing { get; set; }

        /// <summary>
        /// 
        /// Data contenente QUANDO il work oder ha avuto in stato di messo in ONHOLD
        /// </summary>
        public DateTime? StatusOnHold { get; set; }

        /// <summary>
        /// 
        /// Data contenente QUANDO il work oder ha avuto in stato di messo in COMPLETED
        /// </summary>
        public DateTime? StatusCompleted { get; set; }

        /// <summary>
        /// 
        /// Data contenente QUANDO il work oder ha avuto in stato di messo in BILLING
        /// </summary>
        public DateTime? StatusBilling { get; set; }

        /// <summary>
        /// 
        /// Data contenente QUANDO il work oder ha avuto in stato di messo in INVOICED
        /// </summary>
        public DateTime? StatusInvoiced { get; set; }

        /// <summary>
        /// 
        /// Data contenente QUANDO il work oder ha avuto in stato di messo in CANCELED
        /// </summary>
        public DateTime? StatusCanceled { get; set; }

        /// <summary>
        /// 
        /// Data contenente QUANDO il work oder ha avuto in stato di messo in NEW
        /// </summary>
        public DateTime? StatusNew { get; set; }

        /// <summary>
        /// 
        /// Numero di commessa di riferimento del cliente
        /// </summary>
        public string ExternalReference { get; set; }

        /// <summary>
        /// 
        /// Reference to the table officechecklist and the identifying scheme for some check (see checklist_documentation in the addendum)
        /// </summary>
        public int? Custom1 { get; set; }

        /// <summary>
        /// 
        /// Identifying number of the subscheme, customized for our application, this field is the upper level of the tree scheme and is use to evaluate the
        /// state of completion of a work order based on sub scheme input completed or not by the user
        /// </summary>
        public int? Custom2 { get; set; }

        /// <summary>
        /// 
        /// Custom
        /// </summary>
        public int? Custom3 { get; set; }

        /// <summary>
        /// 
        /// Custom
        /// </summary>
        public int? Custom4 { get; set; }

        /// <summary>
        /// 
        /// Custom
        /// </summary>
        public int? Custom5 { get; set; }

        /// <summary>
        /// 
        /// Custom
        /// </summary>
        public int? Custom6 { get; set; }

        /// <summary>
        /// 
        /// Custom
        /// </summary>
        public int? Custom7 { get; set; }

        /// <summary>
        /// 
        /// Custom
        /// </summary>
        public int? Custom8 { get; set; }

        /// <summary>
        /// 
        /// Custom
        /// </summary>
        public int? Custom9 { get; set; }

        /// <summary>
        /// 
        /// Identifies the custom text field at position 1
        /// </summary>
        public string Customtext1 { get; set; }

        /// <summary>
        /// 
        /// Identifies the custom text field at position 2
        /// </summary>
        public string Customtext2 { get; set; }

        /// <summary>
        /// 
        /// Identifies the custom text field at position 3
        /// </summary>
        public string Customtext3 { get; set; }

        /// <summary>
        /// 
        /// Identifies the custom text field at position 4
        /// </summary>
        public string Customtext4 { get; set; }

        /// <summary>
        /// 
        /// Identifies the custom text field at position 5
        /// </summary>
        public string Customtext5 { get; set; }

        /// <summary>
        /// 
        /// Identifies the custom text field at position 6
        /// </summary>
        public string Customtext6 { get; set; }

        /// <summary>
        /// 
        /// Identifies the custom text field at position 7
        /// </summary>
        public string Customtext7 { get; set; }

        /// <summary>
        /// 
        /// Identifies the custom text field at position 8
        /// </summary>
        public string Customtext8 { get; set; }

        /// <summary>
        /// 
        /// Identifies the custom text field at position 9
        /// </summary>
        public string Customtext9 { get; set; }

        /// <summary>
        /// Concatenation Project0, Project1, Project2
        /// </summary>
        [Default]
        public string ProjectNumber { get; set; }

        /// <summary>
        /// Date to track when the workorder was created with a undefined status
        /// </summary>
        public DateTime? StatusUndefined { get; set; }

        /// <summary>
        /// Date to track when the first scheme was created on the workorder
        /// </summary>
        public DateTime? FirstScheme { get; set; }

        /// <summary>
        /// Additional metadata on the entity as JSON entry
        /// </summary>
        public string ExternalSystem { get; set; }
    }
}
