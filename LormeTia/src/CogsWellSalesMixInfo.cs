/*
 * One sales mix row per item and business date for a site, with net quantity, retail price and net
 * sales. The Key attribute marks Id as the primary key.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace LormeTia;

public class CogsWellSalesMixInfo
	{
		[Key]
	public int Id { get; set; }

	public DateTime BusinessDate { get; set; }

	public string SiteId { get; set; }

	public string ItemId { get; set; }

	public string ItemName { get; set; }

	public string SalesCategoryId { get; set; }

	public string SalesCategoryName { get; set; }

	public double NetQuantitySold { get; set; }

	public double ItemRetailPrice { get; set; }

	public double TotalNetSales { get; set; }
}
