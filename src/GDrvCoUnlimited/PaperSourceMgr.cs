/*
 * Fetches a ticket from a chosen paper source on the Co460 device and moves it towards the coder.
 * GetTicket picks a path: do nothing, leporello pages, a chain of stackers, the front slot, or a
 * single stacker sent straight to co460.Transport. The _iSStackerEmpty flags persist across calls,
 * so chained retrieval can skip stackers that already ran dry. GetTicket resets _codingOptions and
 * _sourcePosition on every call, and only the optimized leporello path sets them, so callers read
 * CodingOptions and SourcePosition after GetTicket returns.
 */
using System;
using System.Threading;
using GDevice;
using TorvoZo;
using TorvoZo.Devices;
using static TorvoZo.Devices.Co460;
using TransportOptions = TorvoZo.Devices.Co460.TransportOptions;
using static GDevice.GDeclaration;

namespace GDrvCoUnlimited
{

	#region enums and subclasses

	internal enum MessageDomainEnum
	{
		frmConfigureTest = 1,
		PaperSource = 2,
		TestPattern = 3,
	}

	#endregion // enums and subclasses

	#region PaperSourceMgr

	internal class PaperSourceMgr
	{
		#region variables

		/// <summary>
		/// One flag per stacker (A, B, C at indexes 0..2, see GetStacker); true once that stacker
		/// reported ErrorTicketEmpty during chained retrieval.
		/// </summary>
		private bool[] _iSStackerEmpty;
		private GGDrvCoUnlimited _driver;
		/// <summary>
		/// Fixed at construction; read only in the optimized leporello path, where false forces
		/// OneSided coding.
		/// </summary>
		private bool _batchCut;
		private CodingOptions _codingOptions;
		private TransportPosition _sourcePosition;
		#endregion // variables

		#region Communications
		private Co460 co460
		{
			get { return _driver.co460; }
		}
		#endregion // Communications

		#region private methods

		#region StackerEmpty

		/// Reset the array to false states (ie not empty for each stacker)
		private void ResetStackerEmpty()
		{
			Array.Clear(_iSStackerEmpty, 0, _iSStackerEmpty.Length);
		}

		/// <summary>
		/// Returns -1 for any non-stacker position; the callers here only pass stacker positions
		/// taken from GetChainedStacks.
		/// </summary>
		private static int GetStacker(TransportPosition pos)
		{
			switch (pos)
			{
				case TransportPosition.ToStackerA: return 0;
				case TransportPosition.ToStackerB: return 1;
				case TransportPosition.ToStackerC: return 2;
			}

			return -1;
		}

		private bool IsStackerEmpty(TransportPosition tpos)
		{
			int iStacker = GetStacker(tpos);
			return _iSStackerEmpty[iStacker];
		}

		private void SetStackerEmpty(TransportPosition tpos, bool state)
		{
			int iStacker = GetStacker(tpos);
			_iSStackerEmpty[iStacker] = state;
		}
		#endregion // StackerEmpty

		#endregion // private methods

		#region public methods

		#region Constructors

		public PaperSourceMgr(GGDrvCoUnlimited driver, bool batchCut)
		{
			_driver = driver;
			_iSStackerEmpty = new bool[3] {false, false, false};
			_batchCut = batchCut;
		}
		#endregion // Constructors

		/// <summary>
		/// Set only when GetTicket took the optimized leporello path; otherwise None after each
		/// GetTicket call.
		/// </summary>
		public CodingOptions CodingOptions => _codingOptions;

		public TransportPosition SourcePosition => _sourcePosition;

		public void GetTicket(EPaperSource paperSource, int batchNumOrder, int batchQuantity, bool optimizeLeporello)
		{
			// Reset first so values from an earlier call are never seen by the caller.
			_codingOptions = CodingOptions.None;
			_sourcePosition = TransportPosition.None;

			switch (paperSource)
			{
				case EPaperSource.DONOTHING: return;

				case EPaperSource.LEPORELLO_PAGE_1:
				case EPaperSource.LEPORELLO_PAGE_2:
				case EPaperSource.ANY_LEPORELLO_PAGE:
					GetTicketLeporello(paperSource, batchNumOrder, batchQuantity, optimizeLeporello);
					return;

				default:

					CardPositions pos = co460.GetCardPositions();
					// For every non-leporello source, a ticket already in read position means no
					// transport at all.
					if (CardPositions.IsTicketInReadPosition(pos))
					{
						// Nothing needed, card is in read position
						return;
					}

					// Chained sources are checked before SimplePaperSourceToCoder, which has no
					// case for them and would return Invalid.
					var chaintpos = GetChainedStacks(paperSource);
					if (chaintpos != null)
					{
						GetTicketChainedStacks(chaintpos, TransportOptions.None);
						return;
					}

					var tpos = SimplePaperSourceToCoder(paperSource);
					if (tpos == TransportPosition.FromFront)
					{
						GetTicketFromFront();
						return;
					}

					// Single stacker positions, and Invalid for unmapped sources, go straight to
					// the device.
					co460.Transport(tpos, TransportPosition.None, TransportOptions.None);

					break;
			}
		}

		private void GetTicketLeporello(EPaperSource paperSource, int batchNumOrder, int batchQuantity, bool optimizeLeporello)
		{
			CardPositions pos = co460.GetCardPositions();
			bool L1, L2;

			L1 = CardPositions.IsTicketInLeporello1Position(pos);
			L2 = CardPositions.IsTicketInLeporello2Position(pos);

			// Tickets still to cut in the batch. For example, quantity 5 and order 3 gives 2, so
			// None; order 4 gives 1, so CutNoIssue; order 5 gives 0, so OneSided unless a ticket
			// already sits in read position.
			int iToCut = batchQuantity - batchNumOrder;

      TransportPosition tpos;
			// Prefers the page where a ticket already is, Leporello1 over Leporello2, and defaults
			// to Leporello1.
			if (paperSource == EPaperSource.ANY_LEPORELLO_PAGE)
			{
				if (L1)
				{
					tpos = TransportPosition.ToLeporello1;
				}
				else if (L2)
				{
					tpos = TransportPosition.ToLeporello2;
				}
				else
				{
					tpos = TransportPosition.ToLeporello1;
				}
			}
			else
			{
				tpos = SimplePaperSourceToCoder(paperSource);
			}

			// When optimizing, no transport is issued; position and options are handed back
			// through the properties instead. Otherwise the ticket is moved now with AsLeporello.
			if (optimizeLeporello)
			{
				_sourcePosition = tpos;

				if (!_batchCut)
				{
					_codingOptions = CodingOptions.OneSided;
				}
				else
				{
					if (iToCut >= 2)
					{
						_codingOptions = CodingOptions.None;
					}
					else
					{
						if (iToCut == 1)
						{
							_codingOptions = CodingOptions.CutNoIssue;
						}
						else
						{
							// On the last ticket, a ticket already in read position clears both
							// outputs so the caller moves nothing.
							if (CardPositions.IsTicketInReadPosition(pos))
							{
								_sourcePosition = TransportPosition.None;
								_codingOptions = CodingOptions.None;
								return;
							}

							_codingOptions = CodingOptions.OneSided;
						}
					}
				}
				return;
			}
			co460.Transport(tpos, TransportPosition.None, TransportOptions.AsLeporello);
		}

		/// <summary>
		/// Retries every 250 ms while the device reports ErrorCardStuck, until about 5 s after the
		/// first attempt; any other error, or the timeout, is rethrown.
		/// </summary>
		private void GetTicketFromFront()
		{
			DateTime dt = DateTime.Now;

			while (true)
			{
				try
				{
					// Park card from front into the ready position
					co460.Transport(TransportPosition.FromFront, TransportPosition.None, TransportOptions.None);
				}

				catch (DeviceException de)
				{
					if (DateTime.Now.Subtract(dt).TotalMilliseconds > 5000 || de.Error != DeviceErrorCode.ErrorCardStuck)
					{
						throw de;
					}

					Thread.Sleep(250);
					continue;
				}

				break;
			}
		}

		/// More dynamic transporting for put ticket 
		private void GetTicketChainedStacks(TransportPosition[] chaintpos, TransportOptions optTransport)
		{
			// Starts at the first stacker not flagged empty, or at index 0 if all are flagged.
			int iComStackerPos = FindFirstNonEmptyStacker(chaintpos);
			int iNextComStacker = iComStackerPos;
			while (true)
			{
				TransportPosition tpos = chaintpos[iNextComStacker];

				try
				{
					co460.Transport(tpos, TransportPosition.None, optTransport);
				}
				catch (DeviceException de)
				{
					if (de.Error == DeviceErrorCode.ErrorTicketEmpty)
					{
						SetStackerEmpty(tpos, true);
						// Wraps round the chain. For example, with chain A,B,C starting at B: B
						// empty goes to C, C empty goes to A, A empty reaches index 1 again, so
						// all flags are cleared and the error is rethrown; the next call then
						// starts from A.
						if (++iNextComStacker == chaintpos.Length) iNextComStacker = 0;

						if (iNextComStacker == iComStackerPos)
						{
							ResetStackerEmpty();
							throw de;
						}
						continue;
					}
					else
					{
						// Any device error other than an empty stacker ends retrieval at once,
						// leaving the flags untouched.
						throw de;
					}
				}

				break;
			}
		}

		private int FindFirstNonEmptyStacker(TransportPosition[] chaintpos)
		{
			for (int index = 0; index < chaintpos.Length; index++)
			{
				var tpos = chaintpos[index];

				if (!IsStackerEmpty(tpos))
				{
					return index;
				}
			}
			return 0;
		}

		/// <summary>
		/// Legacy, ONLY and REENTRY variants map to the same positions as the plain sources;
		/// chained and unknown sources give Invalid.
		/// </summary>
		private static TransportPosition SimplePaperSourceToCoder(EPaperSource paperSource)
		{
			switch (paperSource)
			{
				// Take from front		
				case EPaperSource.FRONT_SIDE:
					return TransportPosition.FromFront;

				// Stacker A
				case EPaperSource.STACKER_A:
					return TransportPosition.ToStackerA;

				// Stacker B
				case EPaperSource.STACKER_B:
					return TransportPosition.ToStackerB;

				// Stacker C
				case EPaperSource.STACKER_C:
					return TransportPosition.ToStackerC;

				// Stacker A from legacy
				case EPaperSource.STACKER_LEGACY:
					return TransportPosition.ToStackerA;

				// Front side from legacy		
				case EPaperSource.FRONT_LEGACY:
					return TransportPosition.FromFront;

				// Stacker 1
				case EPaperSource.STACKER_A_ONLY:
					return TransportPosition.ToStackerA;

				// Stacker 2
				case EPaperSource.STACKER_B_ONLY:
					return TransportPosition.ToStackerB;

				// Stacker 3
				case EPaperSource.STACKER_C_ONLY:
					return TransportPosition.ToStackerC;

				// Reentry from stacker A
				case EPaperSource.STACKER_A_REENTRY:
					return TransportPosition.ToStackerA;

				// Leporello 1	
				case EPaperSource.LEPORELLO_PAGE_1:
					return TransportPosition.ToLeporello1;

				// Leporello 2
				case EPaperSource.LEPORELLO_PAGE_2:
					return TransportPosition.ToLeporello2;

				default:
					return TransportPosition.Invalid;
			}
		}

		/// <summary>
		/// AB_ONLY and AB_FIRST give the same chain, as do ABC_FIRST and ABC_ONLY; array order is
		/// the order stackers are tried. Null tells GetTicket the source is not chained.
		/// </summary>
		private static TransportPosition[] GetChainedStacks(EPaperSource paperSource)
		{
			switch (paperSource)
			{
				// Chained stackers A and B
				case EPaperSource.AB_ONLY:
				case EPaperSource.AB_FIRST:
					return new[] { TransportPosition.ToStackerA, TransportPosition.ToStackerB };

				// Chained stackers A, B and C
				case EPaperSource.ABC_FIRST:
				case EPaperSource.ABC_ONLY:
					return new[] { TransportPosition.ToStackerA, TransportPosition.ToStackerB, TransportPosition.ToStackerC };

				default:
					return null;
			}
		}
		#endregion // public methods

	}
	#endregion // PaperSourceMgr
}
