using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.TouchControls;
using Torvozo.Services;
using Torvozo.ConfiguratorPresentationLayer;
using Torvozo.Application;
using Torvozo.ConfiguratorServices;
using Torvozo.Internationalization;
using TorvoZo.Resources;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms.CrystalReportControls;

namespace Torvozo.ConfiguratorApplication
{
   internal partial class PropertySheetPreference : Torvozo.Application.PropertySheetControl
   {
      #region enum LocalizationEnum
      /// <summary>
      /// Label keys for the preferences sheet. Every member has an explicit value, so reordering or
      /// inserting members leaves the others unchanged. Changing a value makes that member point to
      /// a different label. Values 21, 29, 33, 38 to 45 and 54 are not assigned to any member here.
      /// </summary>
      private enum LocalizationEnum
      {
         /// <summary>
         /// Feature is the only member with value 0, and no member is negative. The French note
         /// beside each member is free text that the code never reads. Only the numeric value
         /// matters.
         /// </summary>
         Feature = 0,//                    Fonctionnalités
         ActionPad = 1,//                  AccBumBote	
                                           //<dd>La configuration de l'accès aux boutons permet de gérer les 4 transactions disponibles sur le boîtier de vente, associées à 4 boutons physiques sur la valise de ventes.
                                           //Si au moins l'une d'elle est configurée, les quatre seront obligatoires (seules des transactions "Produits groupes" pouvant être non renseignées).
                                           //<dt>La première peut être installée indépendamment. Pour les 3 suivantes, l'installation est groupée.
                                           //Soit vous n'installez pas ces 3 transactions, soit vous les renseignez toutes les trois, avec les préférences respectives "Préférences (Valider la quantité, Produit(s) Favori(s), Commande B2B)."
                                           //<dt>Pour utiliser la transaction "Produit(s) Favoris(s)" et la transaction "Commande B2B", il est obligatoire d'avoir renseigné la préférence "Valider la quantité"
                                           //Installation groupée des transactions 2ème pad où la première vente, les Favoris, la cde BtoB de Secondaire pad
         B2bPreference = 2,//              PreferenceB2b	
                                           //Préférence(s) lié(e)(s) à la transaction "Commande B2B"

         Owner = 3,//                      Proprietaire
                                           //Nom du contrôleur à imprimer sur les reçus des clients
         Favorites = 4,//                  Favoris
                                           //gestion des favoris du client, "Valider la quantité" "Produit(s) Favori(s)" "Commande B2B"
         ValidityStartDate = 5,//          Date dedébutdevalid
         Refund = 6,//                     Remboursement
         Cancellation = 7,//               Annulation
                                           //AnnulationEditionDuplicata
         TicketIssuing = 8,//              Edit° des titresAchatComptant
                                           //AnnulationEditionDuplicata
         Invoice = 9,//                    Facturation
                                           //Préférences d'édition des factures détaillées et sans-contact
         OwnerLbl = 10,//                  LibelleProprietaire
                                           //nom du contrôleur à imprimer sur les reçus des clients
         PriceCat = 11,//                  Catégtarifaire
         Product = 12,//                   Produit
         Depot = 13,//                     Dépositrapidepopup
                                           //RaPopDacht
         TodayAtBegin = 14,//              Aujourd'huiAuDebut
         DayChange = 15,//                 Changementdejournée
                                           //ChgmentJournne
         AutoRefund = 16,//                RemboursementAutomatique
                                           //lors d'une correction à zéro : remboursement automatique ou non de la vente
         Cancelperiod = 17,//              Delaiannulation
         TicketIssuingImmediate = 18,//    Editiondestitresimmédiate
         TicketIssuingDuplicate = 19,//    Editiondestitresduplicata
         InvoiceAuto = 20,//               Editionautomatique
         /// <summary>
         /// InvoiceAuto is 20 and this member is 22, so value 21 is skipped.
         /// </summary>
         KeyCardSerial = 22,//             Nserietkcard
                                           //Qand le contrôle de N° série de TKC failed, affiche dans le résumé la carte TKC écartée
         InvoiceFormat = 23,//             FormatEditionFacture
         InvoiceCopy = 24,//               DuplicataEditionFacture
                                           //Edition de duplicata de factures
         SecondaryPad = 25,//              DeuxiemeBoitier
         MainPad = 26,//                   PremierBoitier
                                           //Nommage du boîtier de vente
         PadsProduct = 27,//               lblProduct
                                           //desactiver validité et facturation mais les conserver en préférence
         PadsPayment = 28,//               lblpayment
                                           //Validité, facturation, prestation et transfert de caisse à la fin des deux premiers boîtiers
         PadsCashDesk = 30,//              lblCashDesk
                                           //TransfertCaisse
         PadsShiftHistory = 31,//          lblHistoryShift
                                           //Historique de caisse
         PadsReports = 32,//               lblReport
                                           //Rapport de caisse
         FavoritesB2B = 34,//              LabelfavorisB2B
         B2B = 35,//                       LabelCdeB2B
         QtyValidation = 36,//             ContrôleSaisieQuantté
                                           //impose le controle obligatoire de la saisie de la quantté
         QtyValidationLbl = 37,//          LigneQtity
         /// <summary>
         /// This jumps from 37 to 46, leaving 38 to 45 free in this enum.
         /// </summary>
         Shift = 46,//                     Poste
                                           //Gestion des postes
         AutoTransmission = 47,//          Initialisationdelatransmission
                                           //Lancement autom de la transmission d'initialisation
         TurnoverDisplay = 48,//           Affichagedeschiffresd'affaire
         /// <summary>
         /// ByCash (50), just below, and Payment (83) carry the same French note. They are still
         /// separate keys with separate values and cannot replace one another.
         /// </summary>
         SetAsPreference = 49,//           DefinircommePrfrence
                                           //LibCmePrfrence
         ByCash = 50,//                    Encaissement
         StartImmediately = 51,//          Immediategement
         AfterEndOfSeries = 52,//          Aprèslaclôture
         /// <summary>
         /// StartAutomatically (53) and StartTransmissionAutomatically (57) share the same French
         /// note. They are also distinct values and are not interchangeable.
         /// </summary>
         StartAutomatically = 53,//        Démarragedelatransmissionautomatique
         PrintOnEachLine = 55,//           Impressionsurchaqueligne
         DisplayInCashDesk = 56,//         Affichageencaisse
                                           //Affichage en caisse sous form de pancarte
         StartTransmissionAutomatically = 57,//Démarragedelatransmissionautomatique
         OnCreditInformation = 58,//       info suramortissement
                                           //afficher sous le bouton payer de façon dynamique le montant exact sur credit
         ShowAmounts = 59,//               AfficheLesmontants
                                           //Imposer la demande de confirmation lors du paiement supérieur
         BeginningOfTransaction = 60,//    Endébutdetransaction
         AutologonSale = 61,//             CompteAutomatiqueVente
                                           //compte opérateur pour la vente
         AutologonConsulting = 62,//       CompteAutomatiqueConsultation
                                           //compte opérateur lors des consultations
         AutologonAdjustment = 63,//       CompteAutomatiqueAjustement
                                           //compte lors des ajustements
         FormatA4 = 64,//                  FormatA4
         FormatSmall = 65,//               FormatTicket
                                           //Ticket format minimum
         ValidityStartDateSetToToday = 66,//jourinitial
         /// <summary>
         /// The members prefixed ValidityStartDate take the consecutive values 66 to 70. A new
         /// option in this group needs a value outside that range, because 71 is already Company.
         /// </summary>
         ValidityStartDateKeepSelectedDate = 67,//ConserverValiditesaisie
         ValidityStartDateDefault = 68,//  valeurParDefaut
                                           //Validité base sur le jour de vente
         ValidityStartDateTomorrowFrom = 69,//lendemainà
         ValidityStartDateYesterdayUntil = 70,//laveilleà
         Company = 71,//                   Entreprise
                                           //Nom de l'entreprise
         CorporateName = 72,//             Raisonsociale
         /// <summary>
         /// Company through Addressee take the consecutive values 71 to 78, with no gaps.
         /// </summary>
         Logo = 73,//                      Logo
         Address = 74,//                   Adresse
         SIRET = 75,//                     SIRET
         AccountNumber = 76,//             NoDeCompte
         TaxId = 77,//                     NoTVA
         Addressee = 78,//                 CoordonnesDeFacturation
                                           //Coordonnées de facturation ou l'utilisateur saisi les informations de facturation
         InvoiceHeader = 79,//             Entêtefacturation
                                           //Contenu de l'entête de facturation
         InvoiceDetail = 80,//             Gestiondesfactures
                                           //Gestion des factures
         InvoiceProduction = 81,//         FacturesEnProduction
                                           //Gestion des factures des billets en productiond
         OverwriteAddress = 82,//          Permettrediremplacerlacoordonnedefacturation
                                           //Possibilité de changer les coordonnées de facturation
         Payment = 83,//                   Encaissement
                                           //Gestion des factures des billets encaissé
         PanelRideHistory = 84,//          PanelHistoriqueRemonte
         LabelRideStartDate = 85,//        lblDuTheStart
         /// <summary>
         /// DeliveryMode (86) and its three modes (87 to 89) are consecutive. Confirmation and
         /// ConfirmationValue follow at 90 and 91.
         /// </summary>
         DeliveryMode = 86,//              ModeDelivrance
                                           //Pour accéder à la préférence optionnelle pour un acceuil "Édition et mode de délivrance"
         DeliveryModePaper = 87,//         Papier
                                           //Pour activer le mode de délivrance "Papier"
         DeliveryModeEmail = 88,//         e-mail
                                           //Pour activer le mode de délivrance "e-mail"
         DeliveryModePaperOrEmail = 89,//  Papier/Codebarre
                                           //Pour activer le mode de délivrance "Papier/Codebarre"
         Confirmation = 90,//              ConfirmationAchat
                                           //Pour accéder aux préférences "Confirmation d'achat"
         ConfirmationValue = 91,//         ConfirmationNecessaire
                                           //Pour activer cette préférence pour imposer la confirmation d'achat par le client
      }
      #endregion enum LocalizationEnum
   }
}
